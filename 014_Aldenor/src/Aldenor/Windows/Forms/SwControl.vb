' Hides controls in a vertical stack and closes the gap by moving later controls up, then restores
' the layout when they are shown again. The two-control helper puts one control in the hidden
' control's place and remembers that control's original top. The list helper records each
' control's spacing when it is built and keeps a hidden flag per control. On every change it lays
' out all visible controls again, starting from the first control's top.
Namespace Aldenor.Windows.Forms
Public Class SwControl
  Public Class ShowHideTwoControlVerticalHelper
    Public ControlToHide As Control
    Public ControlToMoveUp As Control
    Private ControlToMoveUpTopOriginal As Integer = -1

    Public Sub New(ctrlToHide As Control, ctrlToMoveUp As Control)
      ControlToHide = ctrlToHide
      ControlToMoveUp = ctrlToMoveUp
    End Sub

    Public Property Hidden As Boolean
      Get
        Return mvarHidden
      End Get
      Set(value As Boolean)
        If Not mvarHidden And value Then
          ' The top is captured only on the first hide, so a later hide keeps that first top,
          ' which the show branch restores.
          If ControlToMoveUpTopOriginal = -1 Then
            ControlToMoveUpTopOriginal = ControlToMoveUp.Top
          End If
          ControlToHide.Visible = False
          ControlToMoveUp.Top = ControlToHide.Top
          mvarHidden = True
        ElseIf mvarHidden And Not value Then
          ControlToMoveUp.Top = ControlToMoveUpTopOriginal
          ControlToHide.Visible = True
          mvarHidden = False
        End If
      End Set
    End Property
    Private mvarHidden As Boolean = False
  End Class

  Public Class ShowHideControlVerticalHelper
    Public Controls As New List(Of Control)
    ''' <summary>
    ''' For each control, this is the distance from its top to the next control's top, or its own
    ''' height for the last one, so closing a gap keeps the original spacing.
    ''' </summary>
    Public ControlHeightEx As New List(Of Integer)
    Public Hidden As New List(Of Boolean)
    Private ControlToMoveUpTopOriginal As Integer = -1
    Private mvarHidden As Boolean = False

    ''' <summary>
    ''' Spacing is read from the current layout in the given order, so controls must already be
    ''' positioned and listed as they appear from top to bottom.
    ''' </summary>
    Public Sub New(listControls As IEnumerable(Of Control))
      Controls.AddRange(listControls)
      For intX = 0 To listControls.Count - 1
        Hidden.Add(False)
        If intX = listControls.Count - 1 Then
          ControlHeightEx.Add(listControls(intX).Height)
        Else
          ControlHeightEx.Add(listControls(intX + 1).Top - listControls(intX).Top)
        End If
      Next
    End Sub

    Private Function GetControlIndex(ctrl As Control) As Integer
      Return Controls.IndexOf(ctrl)
    End Function

    Public Sub ShowHide(ctrl As Control, boolHide As Boolean)
      If boolHide Then
        Hide(ctrl)
      Else
        Show(ctrl)
      End If
    End Sub

    Public Sub Hide(ctrl As Control)
      Dim intControl As Integer = GetControlIndex(ctrl)
      If intControl = -1 Then
        Exit Sub
      End If
      If Hidden(intControl) Then
        Exit Sub
      End If
      Hidden(intControl) = True
      Redraw()
    End Sub

    Public Sub Show(ctrl As Control)
      Dim intControl As Integer = GetControlIndex(ctrl)
      If intControl = -1 Then
        Exit Sub
      End If
      If Not Hidden(intControl) Then
        Exit Sub
      End If
      Hidden(intControl) = False
      Redraw()
    End Sub

    ''' <summary>
    ''' Starts at the first control's top and stacks each visible control by its recorded spacing;
    ''' hidden controls are made invisible but not moved. Example: tops 10, 40 and 70 give spacings
    ''' 30, 30 and the last control's height, and hiding the second control puts the third at 40.
    ''' </summary>
    Private Sub Redraw()
      Dim intNextTop As Integer = Controls(0).Top
      Dim intNextIndex As Integer = 0
      For intX = 0 To Controls.Count - 1
        If Hidden(intX) Then
          Controls(intX).Visible = False
        Else
          Controls(intX).Visible = True
          Controls(intX).Top = intNextTop
          intNextTop += ControlHeightEx(intX)
        End If
      Next
    End Sub

  End Class
End Class
End Namespace
