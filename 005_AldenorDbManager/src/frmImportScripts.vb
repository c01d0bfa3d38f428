' Form that picks an XML import script and runs it through ImportScript.ExecuteScript, with the
' browse dialog opening in a default folder that SetDefaultPath can set beforehand.
Imports System.Windows.Forms.Control

Partial Public Class frmImportScripts
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub btnImportScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportScript.Click
        Dim smc As Aldenor.Types.SwMessageCollection
        ' The search path is built by PathListAddPath from ApplicationPath(2) and FileSpecPath of
        ' the chosen file; the Interactive check box state is passed through as is.
        smc = ImportScript.ExecuteScript(Me.txtFileName.Text, Aldenor.IO.SwFile.PathListAddPath(Aldenor.IO.SwFile.ApplicationPath(2), Aldenor.IO.SwFile.FileSpecPath(Me.txtFileName.Text, True), False), Me.chkInteractive.Checked, Nothing)
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ' Falls back to ApplicationPath(2) only when SetDefaultPath has not supplied a folder.
        If mvarDefaultPath = String.Empty Then
            mvarDefaultPath = Aldenor.IO.SwFile.ApplicationPath(2)
        End If
        Me.txtFileName.Text = Aldenor.IO.SwFile.GetFileOpen(mvarDefaultPath, "", "Open Import Script", "Script Files (*.xml)|*.xml", True)
    End Sub

    Private mvarDefaultPath As String = String.Empty
    Public Sub SetDefaultPath(ByVal strPath As String)
        mvarDefaultPath = strPath
    End Sub
End Class
