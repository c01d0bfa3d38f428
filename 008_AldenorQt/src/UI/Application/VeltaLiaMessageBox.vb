' Wraps MessageBox.Show so application dialogs share the caption "Aldenor Studio" and get an icon
' chosen by message kind. The ShowMessage, ShowWarning and ShowError variants skip empty text. The
' overloads with trailing Boolean and String parameters ignore those values and forward to the
' shorter form.
Imports System.Windows.Forms
Imports Aldenor.Types

Namespace UI.Application
Public Class VeltaLiaMessageBox
    ''' <summary>
    ''' A type outside these three cases shows nothing.
    ''' </summary>
    Public Shared Sub Show(ByVal strMessage As String, ByVal intMessageType As SwMessageType)
        Select Case intMessageType
            Case SwMessageType.Message
                MessageBox.Show(strMessage, "Aldenor Studio", MessageBoxButtons.OK, MessageBoxIcon.None)
            Case SwMessageType.Warning
                MessageBox.Show(strMessage, "Aldenor Studio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Case SwMessageType.Error
                MessageBox.Show(strMessage, "Aldenor Studio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Select
    End Sub

    ''' <summary>
    ''' Unlike ShowMessage, this shows the box even for empty text.
    ''' </summary>
    Public Shared Sub Show(ByVal strMessage As String)
        Show(strMessage, SwMessageType.Message)
    End Sub

    Public Shared Sub ShowMessage(ByVal strMessage As String)
        ' VB string equality treats Nothing as equal to String.Empty, so a null message is skipped
        ' here as well.
        If strMessage = String.Empty Then Exit Sub
        Show(strMessage, SwMessageType.Message)
    End Sub

    Public Shared Sub ShowMessage(ByVal strMessage As String, ByVal boolReserved As Boolean, Optional ByVal strReserved As String = "")
        ShowMessage(strMessage)
    End Sub

    Public Shared Sub ShowWarning(ByVal strWarning As String)
        If strWarning = String.Empty Then Exit Sub
        Show(strWarning, SwMessageType.Warning)
    End Sub

    Public Shared Sub ShowWarning(ByVal strWarning As String, ByVal boolReserved As Boolean, Optional ByVal strReserved As String = "")
        ShowWarning(strWarning)
    End Sub

    Public Shared Sub ShowError(ByVal strError As String)
        If strError = String.Empty Then Exit Sub
        Show(strError, SwMessageType.Error)
    End Sub

    ''' <summary>
    ''' An empty caption gives the shared one. Callers pass False and "" for the last two, or leave them out.
    ''' </summary>
    Public Shared Sub ShowError(ByVal strError As String, ByVal strCaption As String, Optional ByVal boolReserved As Boolean = False, Optional ByVal strReserved As String = "")
        If strError = String.Empty Then Exit Sub
        If strCaption = String.Empty Then strCaption = "Aldenor Studio"
        ' Calls MessageBox directly rather than Show, because Show always uses the shared caption.
        MessageBox.Show(strError, strCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Returns the button the user pressed. By default the buttons are Yes and No with a question
    ''' icon.
    ''' </summary>
    Public Shared Function ShowConfirmMessage(ByVal strMessage As String, Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.YesNo, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Question) As DialogResult
        Return MessageBox.Show(strMessage, "Aldenor Studio", buttons, icon)
    End Function

    Public Shared Function ShowConfirmMessage(ByVal strMessage As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon, ByVal boolReserved As Boolean, Optional ByVal strReserved As String = "") As DialogResult
        Return ShowConfirmMessage(strMessage, buttons, icon)
    End Function

End Class
End Namespace
