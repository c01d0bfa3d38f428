' Shows WinForms message boxes that all carry one shared, settable title, mapping each message
' kind to an icon with a single OK button. The confirm variant lets the caller choose the buttons
' and icon, and returns the user's choice.
Imports System.Windows.Forms

Imports Aldenor.Data
Imports Aldenor.Types

Namespace Aldenor.Windows.Forms

Public Class SwMessageBox

    ''' <summary>
    ''' This value is shared across the whole application, so setting Title changes the caption of
    ''' every later box, not just the next one.
    ''' </summary>
    Private Shared mvarTitle As String = "Aldenor"

    Public Shared Property Title() As String
        Get
            Return mvarTitle
        End Get
        Set(ByVal value As String)
            mvarTitle = value
        End Set
    End Property

    Public Shared Sub Show(ByVal strMessage As String, ByVal intMessageType As SwMessageType)
        ' Only Message, Warning and Error are matched; any other SwMessageType value shows
        ' nothing.
        Select Case intMessageType
            Case SwMessageType.Message
                System.Windows.Forms.MessageBox.Show(strMessage, Title, MessageBoxButtons.OK, MessageBoxIcon.None)

            Case SwMessageType.Warning
                System.Windows.Forms.MessageBox.Show(strMessage, Title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Case SwMessageType.Error
                System.Windows.Forms.MessageBox.Show(strMessage, Title, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Select
    End Sub

    Public Shared Sub ShowMessage(ByVal strMessage As String)
        ' VB string equality treats Nothing as empty, so a Nothing message is skipped too.
        If strMessage = String.Empty Then Exit Sub
        Show(strMessage, SwMessageType.Message)
    End Sub

    Public Shared Sub ShowWarning(ByVal strWarning As String)
        If strWarning = String.Empty Then Exit Sub
        Show(strWarning, SwMessageType.Warning)
    End Sub

    Public Shared Sub ShowError(ByVal strError As String)
        If strError = String.Empty Then Exit Sub
        Show(strError, SwMessageType.Error)
    End Sub

    ''' <summary>
    ''' Unlike the three helpers above, this method still shows an empty message.
    ''' </summary>
    Public Shared Function ShowConfirmMessage(ByVal strMessage As String, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.YesNo, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Question) As DialogResult
        Return System.Windows.Forms.MessageBox.Show(strMessage, Title, buttons, icon)
    End Function

End Class

End Namespace
