' Debounces a NumericUpDown: each ValueChanged restarts a 200 ms timer, and on the tick the
' supplied callback runs with the control and the Tag captured at the last change. The wrapper's
' own ValueChanged event is then raised. A TextChanged that arrives while no timer is pending
' reports at once.
Imports System.Windows.Forms

Namespace Aldenor.Windows.Forms
Public Class SwNumericUpDownWrapper

  Public NumericUpDown As NumericUpDown

  Public Sub New(nud As NumericUpDown, onValueChanged As ValveChangedDelegate)
    MyBase.New
    NumericUpDown = nud
    AddHandler nud.ValueChanged, AddressOf nud_ValueChanged
    AddHandler nud.TextChanged, AddressOf nud_TextChanged
    ' This must not be Nothing, because Timer_Tick invokes it without a check.
    Me.OnValueChanged = onValueChanged
    Me.Timer = New Timer
    AddHandler Timer.Tick, AddressOf Timer_Tick
    Timer.Interval = 200
  End Sub

  Private Timer As Timer = Nothing

  Private OnValueChanged As ValveChangedDelegate

  Private LastTag As Object = Nothing

  Public Sub nud_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Debug.WriteLine(Now & vbTab & "nud_ValueChanged")
    LastTag = NumericUpDown.Tag
    Timer.Enabled = True
    ' Stopping and starting resets the countdown, so a burst of changes reports once, 200 ms after
    ' the last one.
    Timer.Stop()
    Timer.Start()
  End Sub

  Public Sub nud_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Debug.WriteLine(Now & vbTab & "nud_TextChanged")
    LastTag = NumericUpDown.Tag
    If Not Timer.Enabled Then
      Timer_Tick(sender, Nothing)
    End If
  End Sub

  Public Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
    ' Wait until user finishes making entries
    If e IsNot Nothing Then
      Debug.WriteLine(Now & vbTab & "Timer_Tick")
    End If
    Timer.Stop()
    Timer.Enabled = False
    OnValueChanged.Invoke(NumericUpDown, New ValueChangedEventArgs(LastTag))
    RaiseEvent ValueChanged(Me, New EventArgs)
  End Sub

  Class ValueChangedEventArgs
    Inherits EventArgs
    Public LastTag As Object
    Public Sub New(objLastTag As Object)
      Me.LastTag = objLastTag
    End Sub
  End Class

  Public Event ValueChanged(sender As Object, e As EventArgs)
  Delegate Sub ValveChangedDelegate(sender As Object, e As ValueChangedEventArgs)
End Class
End Namespace
