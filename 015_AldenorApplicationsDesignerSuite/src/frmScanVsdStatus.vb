''' <summary>
''' Progress dialog for ProjectDb.ScanVsdFiles: once shown it scans every drawing of the project,
''' showing each folder and file, and closes when done. Cancel stops before the next file.
''' </summary>
Public Class frmScanVsdStatus

    Public pdbProjectDb As ProjectDb
    Public tblFolderTypeTable As DsFolderTypeTable
    Public strError As String = String.Empty
    Public Canceled As Boolean = False
    Public boolUpdateShapes As Boolean = False

    Private Sub frmScanVsdStatus_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        strError = pdbProjectDb.ScanVsdFiles(tblFolderTypeTable, boolUpdateShapes, Canceled, Me)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Canceled = True
    End Sub

End Class
