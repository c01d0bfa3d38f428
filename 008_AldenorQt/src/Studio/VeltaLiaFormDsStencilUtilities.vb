''' <summary>
''' The Designer Suite stencils in the stencil folder (DsStencilsPath), each opened in Visio with its
''' masters listed (name and prompt); Update Stencil Path puts the folder into Visio's stencil path.
''' </summary>
Public Class VeltaLiaFormDsStencilUtilities
    Inherits VeltaLiaFormStudioTool

    Private WithEvents tvwStencils As New TreeView
    Private WithEvents btnRefresh As New Button
    Private WithEvents btnUpdateStencilPath As New Button

    Public Sub New()
        Me.Text = "Stencil Utilities"
        tvwStencils.SetBounds(12, 12, 600, 385)
        tvwStencils.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        btnRefresh.Text = "Refresh"
        btnRefresh.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnRefresh.SetBounds(12, 410, 75, 23)
        btnUpdateStencilPath.Text = "Update Stencil Path"
        btnUpdateStencilPath.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnUpdateStencilPath.SetBounds(93, 410, 130, 23)
        Me.Controls.AddRange(New Control() {tvwStencils, btnRefresh, btnUpdateStencilPath})
    End Sub

    ''' <summary>
    ''' Exposes the tree itself, so callers read the stencil and master nodes directly.
    ''' </summary>
    Public ReadOnly Property Stencils As TreeView
        Get
            Return tvwStencils
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the tree from the stencil folder, with one node per .vss or .vssx file in name
    ''' order and a child per master, and returns an error string. Visio is started for the scan and
    ''' quit in the Finally, even when a stencil throws.
    ''' </summary>
    Public Overrides Function Initialize() As String
        Dim strError As String = String.Empty
        ' Cleared first, so a missing folder or a Visio failure leaves an empty tree.
        tvwStencils.Nodes.Clear()
        Dim strFolder As String = VeltaLiaGlobals.Current.DsStencilsPath(True)
        If Not Aldenor.IO.SwDirectory.DirectoryExists(strFolder) Then Return "The stencil folder " & strFolder & " was not found."
        Dim visApp As Microsoft.Office.Interop.Visio.Application = Aldenor.Office.SwVisioApplication.CreateApplication(False, strError)
        If strError <> String.Empty Then Return strError
        Try
            For Each strFile As String In Global.System.IO.Directory.GetFiles(strFolder).OrderBy(Function(s) s)
                Dim strExtension As String = Global.System.IO.Path.GetExtension(strFile).ToLowerInvariant
                If strExtension <> ".vss" AndAlso strExtension <> ".vssx" Then Continue For
                Dim tn As TreeNode = tvwStencils.Nodes.Add(Global.System.IO.Path.GetFileName(strFile))
                Dim strStencilError As String = String.Empty
                Dim visDoc As Microsoft.Office.Interop.Visio.Document = Aldenor.Office.SwVisioApplication.OpenStencil(visApp, strFile, strStencilError)
                If visDoc Is Nothing Then
                    ' A stencil that fails to open keeps its node, with the error appended to the
                    ' file name.
                    tn.Text &= " - " & strStencilError
                    Continue For
                End If
                For Each visMaster As Microsoft.Office.Interop.Visio.Master In visDoc.Masters
                    ' Appending an empty string turns a Nothing prompt into text, so masters
                    ' without a prompt show just their name.
                    tn.Nodes.Add(visMaster.Name & If(visMaster.Prompt & "" <> "", " - " & visMaster.Prompt, ""))
                Next
                ' For example Valves.vss with 12 masters reads Valves.vss (12 masters).
                tn.Text &= " (" & tn.Nodes.Count.ToString & " masters)"
                visDoc.Close()
            Next
        Finally
            visApp.Quit()
        End Try
        Me.Text = "Stencil Utilities - " & tvwStencils.Nodes.Count.ToString & " stencils in " & strFolder
        Return strError
    End Function

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Loads only when the tree is still empty, so a form already filled by an Initialize call
        ' before showing is not scanned twice.
        If tvwStencils.Nodes.Count = 0 Then Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowError(Initialize())
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowError(Initialize())
    End Sub

    Private Sub btnUpdateStencilPath_Click(sender As Object, e As EventArgs) Handles btnUpdateStencilPath.Click
        ' The tree is not reloaded afterwards.
        VeltaLiaDsVisioDrawing.UpdateVisioStencilPathForDs()
    End Sub
End Class
