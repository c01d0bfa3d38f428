' Lets the user pick a root type, build a reflection class tree from it, browse its classes in a
' tree view and export an HTML report. On load the combo box gets two node types, and the first is
' selected. The load button builds the tree into the shared ClassTree field. The report button
' reads that field and does nothing until a tree has been built. Selecting a tree node fills three
' list views in turn, stopping at the first message returned.
Imports Aldenor.Types
Imports Aldenor.IO

Public Class VeltaLiaFormReflectionClassViewer
    ''' <summary>
    ''' Set only by btnLoadClasses_Click; btnRunReport_Click returns early while it is Nothing.
    ''' </summary>
    Public ClassTree As VeltaLiaReflectionClassTree

    Private Sub VeltaLiaFormReflectionClassViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.cbxRootClassName.Items.Add(GetType(Node.Base.VeltaLiaNode))
        Me.cbxRootClassName.Items.Add(GetType(Node.Graph.VeltaLiaGraphNode))

        ' Preselecting index 0 means SelectedItem is not Nothing when the load button is first
        ' clicked.
        Me.cbxRootClassName.SelectedIndex = 0
    End Sub

    Private Sub btnLoadClasses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadClasses.Click
        Dim messages As SwMessageCollection
        Dim messageCollectionViewer As VeltaLiaMessageCollectionViewer

        messages = New SwMessageCollection
        ' ClassTree is replaced even when errors are recorded, so a later report uses this new
        ' tree.
        ClassTree = VeltaLiaReflectionClassTree.CreateClassTree(CType(Me.cbxRootClassName.SelectedItem, Type), messages)

        ' With any error, the tree view keeps its previous contents.
        If (messages.ErrorCount > 0) Then
        Else
            ClassTree.PopulateTreeView(Me.tvClasses)
        End If

        If (messages.ErrorCount > 0) Then
            messageCollectionViewer = New VeltaLiaMessageCollectionViewer
            messageCollectionViewer.Initialize(messages, "There were exceptions", Nothing, False, False)
            messageCollectionViewer.Show()
        End If
    End Sub

    Private Sub tvClasses_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvClasses.AfterSelect
        Dim message As String
        Dim reflectionTreeViewNode As VeltaLiaReflectionClassTreeViewNode

        message = String.Empty

        ' SelectedNode is Nothing when nothing is selected, so the check covers that case; the
        ' cast expects every node in the tree to be a VeltaLiaReflectionClassTreeViewNode.
        reflectionTreeViewNode = CType(tvClasses.SelectedNode, VeltaLiaReflectionClassTreeViewNode)
        If (reflectionTreeViewNode Is Nothing) Then Return

        ' Each later call runs only while message is still empty, so the first reported problem
        ' stops the remaining list views from being filled.
        reflectionTreeViewNode.ReflectionClass.PopulateListViewWithQtProperties(Me.lvQtProperties, message)
        If (message = String.Empty) Then
            reflectionTreeViewNode.ReflectionClass.PopulateListViewWithPublicMethods(Me.lvPublicMethods, message)
            If (message = String.Empty) Then
                reflectionTreeViewNode.ReflectionClass.PopulateListViewWithDotNetProperties(Me.lvNetProperties, message)
            End If
        End If

        If (message <> String.Empty) Then MessageBox.Show(message)
    End Sub

    Private Sub btnRunReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunReport.Click
        Dim htmlReport As String
        Dim fileName As String

        If (ClassTree Is Nothing) Then Return

        htmlReport = ClassTree.CreateHtmlReport(VeltaLiaReflectionClass.CreateReportFlags.All)
        ' The file name is fixed, so every report run writes to the same path.
        fileName = SwFile.ApplicationPathWithTrailingSlash & "Temp\ClassTree.html"
        SwFile.FileWriteAll(fileName, htmlReport)
        SwFile.FileLaunch(fileName, "")
    End Sub

End Class
