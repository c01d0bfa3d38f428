' A progress dialog with a main bar, an optional secondary bar, two messages and a Cancel button.
' Callers set it up with Initialize before showing it, then drive the bars from their work loop.
' The bar updates pump the message loop so a Cancel click can set Abort. The loop must poll Abort,
' or watch for SubProgresCallback returning "abort".
Namespace Aldenor.Windows.Forms
Public Class frmSwProgressForm

  Private ShowSecondaryProgress As Boolean = True

  ''' <summary>
  ''' Only the Cancel button sets this; nothing here stops the work, so the caller must check it.
  ''' </summary>
  Public Property Abort As Boolean

  Public Property MainMessage As String
    Get
      Return lblMainMessage.Text
    End Get
    Set(ByVal value As String)
      lblMainMessage.Text = value
    End Set
  End Property
  Public Property SubMessage As String
    Get
      Return lblSubMessage.Text
    End Get
    Set(ByVal value As String)
      lblSubMessage.Text = value
    End Set
  End Property
  Public Property MainProgressMaximum As Integer
    Get
      Return Me.pbMainProgress.Maximum
    End Get
    Set(ByVal value As Integer)
      pbMainProgress.Maximum = value
    End Set
  End Property

  Sub New()
    InitializeComponent()
  End Sub

  Public Sub ResetMainProgress(intMaximum As Integer)
    pbMainProgress.Value = 0
    pbMainProgress.Maximum = intMaximum
    Application.DoEvents()
  End Sub

  Public Sub ResetSubProgress(intMaximum As Integer)
    pbSubProgress.Value = 0
    pbSubProgress.Maximum = intMaximum
    Application.DoEvents()
  End Sub

  Public Sub IncrementMainProgress()
    SwProgressBar.IncrementValue(pbMainProgress, 1)
  End Sub

  Public Sub IncrementSubProgress()
    SwProgressBar.IncrementValue(pbSubProgress, 1)
  End Sub

  Public Sub SetMainProgress(ByVal intValue As Integer)
    SwProgressBar.SetValue(pbMainProgress, intValue)
  End Sub

  Public Sub SetSubProgress(ByVal intValue As Integer)
    SwProgressBar.SetValue(pbSubProgress, intValue)
  End Sub

  Public Sub SetMainProgressStyle(ByVal intStyle As ProgressBarStyle)
    pbMainProgress.Style = intStyle
  End Sub


  Private Sub btnCancel_Click(sender As Object, e As EventArgs) _
    Handles btnCancel.Click
    Me.Abort = True
  End Sub

  Private Sub frmSwProgressForm_Load(sender As Object, e As EventArgs) _
    Handles MyBase.Load
    ' This reads the flag set by Initialize, so Initialize must run before the form is first
    ' shown. The form shrinks by the gap between the two bars' bottoms.
    If Not ShowSecondaryProgress Then
      Me.Height -= pbSubProgress.Bottom - pbMainProgress.Bottom
    End If

  End Sub

  Public Sub Initialize(boolShowSecondaryProgress As Boolean, Optional icon As Icon = Nothing)
    Me.ShowSecondaryProgress = boolShowSecondaryProgress
    Me.lblSubMessage.Visible = boolShowSecondaryProgress
    Me.pbSubProgress.Visible = boolShowSecondaryProgress
    Me.lblSubMessage.Text = String.Empty
    Me.Icon = icon
    ' With an icon, the control box is turned on so the icon shows, while its close button is
    ' disabled through SwForm.
    If icon IsNot Nothing Then
      ControlBox = True
      SwForm.DisableCloseButton(Me)
    End If
  End Sub

  Public Sub ShowOnTop()
    MyBase.Show()
    SwForm.SetAlwaysOnTop(Me, True)
  End Sub

  ''' <summary>
  ''' Returns "abort" once Cancel has been clicked. Otherwise it sets the sub bar and returns an
  ''' empty string, skipping values above the bar's maximum.
  ''' </summary>
  Public Function SubProgresCallback(intValue As Integer) As String
    Application.DoEvents()
    If Abort Then
      Return "abort"
    End If
    If intValue <= Me.pbSubProgress.Maximum Then
      Me.pbSubProgress.Value = intValue
    End If
    Application.DoEvents()
    Return String.Empty
  End Function

  Public Sub UpdateSubInformation(ByVal strSecondaryMessage As String, ByVal intSecondaryMax As Integer)
    lblSubMessage.Text = strSecondaryMessage
    ResetSubProgress(intSecondaryMax)
  End Sub
End Class
End Namespace
