Imports Aldenor.Types

''' <summary>
''' These helpers wrap the Windows Forms message box and take the caption from the current globals.
''' </summary>
Public Class DalvirixMessageBox

    Private Shared ReadOnly Property Title As String
        Get
            ' Message boxes can be shown before any globals exist; they then have an empty
            ' caption.
            If DalvirixGlobals.Current Is Nothing Then Return String.Empty
            Return DalvirixGlobals.Current.ApplicationTitle
        End Get
    End Property

    '-------------------------------------------------------------------------------------------------------
    '   Shows a message box
    '-------------------------------------------------------------------------------------------------------
    Public Shared Sub Show(ByVal strMessage As String, ByVal intMessageType As SwMessageType)
        ' Information uses no icon. Any message type not listed here shows nothing.
        Select Case intMessageType
            Case SwMessageType.Information
                Windows.Forms.MessageBox.Show(strMessage, Title, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.None)
            Case SwMessageType.Warning
                Windows.Forms.MessageBox.Show(strMessage, Title, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Warning)
            Case SwMessageType.Errorr
                Windows.Forms.MessageBox.Show(strMessage, Title, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Select
    End Sub

    '-------------------------------------------------------------------------------------------------------
    '   Shows a local message (no resource needed)
    '-------------------------------------------------------------------------------------------------------
    Public Shared Sub ShowMessage(ByVal strMessage As String)
        ' An empty message shows no box, so a result that is empty on success, such as the one
        ' from PrintPdf, can be passed straight in.
        If strMessage = String.Empty Then Return
        Show(strMessage, SwMessageType.Information)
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
        Show(strError, SwMessageType.Errorr)
    End Sub

    '-------------------------------------------------------------------------------------------------------
    '   Shows a local message (no resource needed)
    '-------------------------------------------------------------------------------------------------------
    Public Shared Function ShowConfirmMessage(ByVal strMessage As String, Optional ByVal buttons As Windows.Forms.MessageBoxButtons = Windows.Forms.MessageBoxButtons.YesNo, Optional ByVal icon As Windows.Forms.MessageBoxIcon = Windows.Forms.MessageBoxIcon.Question) As Windows.Forms.DialogResult
        ' This does not skip empty text. By default it shows Yes/No buttons with a question icon
        ' and returns the button that was pressed.
        Return Windows.Forms.MessageBox.Show(strMessage, Title, buttons, icon)
    End Function

End Class
