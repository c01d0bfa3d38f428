' Wraps the Windows Forms message box so that each dialog carries the title from
' DalvirixGlobals.Current, or an empty title when no globals instance exists. The message, warning
' and error shortcuts ignore empty text and go through Show, which maps the message type to an
' icon. ShowConfirmMessage returns the user's choice.
Imports Aldenor.Types

Public Class DalvirixMessageBox

    ''' <summary>
    ''' Read on every call, so dialogs pick up the title as soon as Current is assigned.
    ''' </summary>
    Private Shared ReadOnly Property Title As String
        Get
            If DalvirixGlobals.Current Is Nothing Then Return String.Empty
            Return DalvirixGlobals.Current.ApplicationTitle
        End Get
    End Property

    '-------------------------------------------------------------------------------------------------------
    '   Shows a message box
    '-------------------------------------------------------------------------------------------------------
    Public Shared Sub Show(ByVal strMessage As String, ByVal intMessageType As SwMessageType)
        ' Only these three types produce a dialog; any other value returns without showing
        ' anything.
        Select Case intMessageType
            Case SwMessageType.Message
                System.Windows.Forms.MessageBox.Show(strMessage, Title, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.None)
            Case SwMessageType.Warning
                System.Windows.Forms.MessageBox.Show(strMessage, Title, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            Case SwMessageType.[Error]
                System.Windows.Forms.MessageBox.Show(strMessage, Title, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Select
    End Sub

    '-------------------------------------------------------------------------------------------------------
    '   Shows a local message (no resource needed)
    '-------------------------------------------------------------------------------------------------------
    Public Shared Sub ShowMessage(ByVal strMessage As String)
        ' An empty string shows nothing, so a result that is empty on success, such as the one
        ' PrintPdf returns, can be passed straight to these helpers.
        If strMessage = String.Empty Then Return
        Show(strMessage, SwMessageType.Message)
    End Sub

    '-------------------------------------------------------------------------------------------------------
    '   Shows a local warning (no resource needed)
    '-------------------------------------------------------------------------------------------------------
    Public Shared Sub ShowWarning(ByVal strWarning As String)
        If strWarning = String.Empty Then Return
        Show(strWarning, SwMessageType.Warning)
    End Sub

    '-------------------------------------------------------------------------------------------------------
    '   Shows a local error (no resource needed)
    '-------------------------------------------------------------------------------------------------------
    Public Shared Sub ShowError(ByVal strError As String)
        If strError = String.Empty Then Return
        Show(strError, SwMessageType.[Error])
    End Sub

    '-------------------------------------------------------------------------------------------------------
    '   Shows a local message (no resource needed)
    '-------------------------------------------------------------------------------------------------------
    Public Shared Function ShowConfirmMessage(ByVal strMessage As String, Optional ByVal buttons As System.Windows.Forms.MessageBoxButtons = System.Windows.Forms.MessageBoxButtons.YesNo, Optional ByVal icon As System.Windows.Forms.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.Question) As System.Windows.Forms.DialogResult
        ' By default it shows Yes/No buttons with a question icon, and the caller compares the
        ' returned DialogResult.
        Return System.Windows.Forms.MessageBox.Show(strMessage, Title, buttons, icon)
    End Function

End Class
