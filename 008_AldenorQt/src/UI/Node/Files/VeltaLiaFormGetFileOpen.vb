' Lets the user pick one file node from a modal list and returns it, or Nothing if the dialog is
' cancelled. The list holds the files that the given graph node's FileManager finds for the name
' pattern. The entry whose name equals strFileName, ignoring case, is selected first; otherwise
' the first entry is selected. After a non-Cancel answer the chosen node can be brought to its
' latest version, and the form is disposed before returning.
Namespace UI.Node.Files
Partial Public Class VeltaLiaFormGetFileOpen

    Public Shared Function GetFileOpen(ByVal qtNode As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode, _
            ByVal strDialogTitle As String, _
            ByVal strFileName As String, _
            ByVal strFileNamePattern As String, _
            ByVal boolEnsureLatest As Boolean) _
            As Aldenor.Qt.Node.Files.VeltaLiaFileNode

        Dim result As Aldenor.Qt.Node.Files.VeltaLiaFileNode = Nothing
        Dim formGetFile As VeltaLiaFormGetFileOpen
        Dim qtFileList As Aldenor.Qt.Node.Files.VeltaLiaFileList
        Dim qtFileNode As Aldenor.Qt.Node.Files.VeltaLiaFileNode
        Dim qtLastVersion As Aldenor.Qt.Node.Files.VeltaLiaFileNode
        Dim intAnswer As DialogResult

        formGetFile = New VeltaLiaFormGetFileOpen
        Try
            formGetFile.Text = strDialogTitle
            qtLastVersion = Nothing

            qtFileList = qtNode.FileManager.FindFilesByName(strFileNamePattern, False)
            For Each qtFileNode In qtFileList
                formGetFile.lbxFileName.Items.Add(qtFileNode)

                ' Both sides are lower-cased, so the match ignores case, and a later match
                ' overwrites an earlier one. strFileName must not be Nothing, because ToLower is
                ' called on it.
                If qtFileNode.Name.Value.ToLower() = strFileName.ToLower() Then qtLastVersion = qtFileNode
            Next

            If Not (qtLastVersion Is Nothing) Then
                formGetFile.lbxFileName.SelectedItem = qtLastVersion
            Else
                ' With an empty result list nothing is selected, so btnOpen keeps its designer
                ' state. Setting SelectedIndex raises SelectedIndexChanged, which enables btnOpen.
                If formGetFile.lbxFileName.Items.Count > 0 Then formGetFile.lbxFileName.SelectedIndex = 0
            End If


            intAnswer = formGetFile.ShowDialog
            ' Only Cancel yields Nothing; every other dialog result takes the selected list item.
            If intAnswer = Global.System.Windows.Forms.DialogResult.Cancel Then
            Else
                result = CType(formGetFile.lbxFileName.SelectedItem, Aldenor.Qt.Node.Files.VeltaLiaFileNode)
                If boolEnsureLatest Then result.EnsureLatestVersion("", False, Nothing, True)
            End If

        Finally
            ' Disposal sits in Finally so the form is released even when the file lookup or
            ' ShowDialog throws.
            formGetFile.Dispose()
        End Try

        Return result

    End Function

    Private Sub lbxFileName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxFileName.SelectedIndexChanged
        ' Any selection change enables Open, and nothing here disables it again.
        btnOpen.Enabled = True
    End Sub
End Class
End Namespace
