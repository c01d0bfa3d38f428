' Displays the Import Wizard's message log and a headline summarizing the outcome. Errors are
' checked before warnings, and both produce red text. When neither occurs, a blue success message
' is shown. The caller passes the icon so it matches the calling form.
Partial Public Class frmImportWizardOutputLog
  Inherits System.Windows.Forms.Form

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  Public Sub Initialize(ByVal mlResults As Types.SwMessageCollection, _
                        ByVal icon As System.Drawing.Icon)
    Me.Icon = icon
    Me.rtfResults.Text = mlResults.GetMessageLog(False, vbCrLf)

    If mlResults.ErrorCount() > 0 Then
      Me.lblResultHeader.Text = "There were errors running the Import Wizard"
      Me.lblResultHeader.ForeColor = Color.Red
    ElseIf mlResults.WarningCount() > 0 Then
      Me.lblResultHeader.Text = "There were warnings running the Import Wizard"
      Me.lblResultHeader.ForeColor = Color.Red
    Else
      Me.lblResultHeader.Text = "The Import Wizard completed successfully"
      Me.lblResultHeader.ForeColor = Color.Blue
    End If
  End Sub

End Class
