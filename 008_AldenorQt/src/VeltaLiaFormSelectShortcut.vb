' Drives a dialog where the user picks one project from a searchable list. Initialize builds one
' list item per project, each carrying its project in Tag, and stores them in
' ProjectListViewItems. SearchProjects then refills lvProjects from that full list, filtered by
' the search box, on every text change. OK stays disabled until a row is selected, and
' SelectedProject reads the chosen project back from the first selected row's Tag.
Imports Aldenor.Qt.Node.Projects

Public Class VeltaLiaFormSelectShortcut

    Public ReadOnly Property SelectedProject As VeltaLiaProject

        Get
            If Me.lvProjects.SelectedItems.Count = 0 Then
                Return Nothing
            Else
                ' Tag holds the VeltaLiaProject set in Initialize, so the selected row maps straight
                ' back to its project; with no selection this returns Nothing.
                Return lvProjects.SelectedItems(0).Tag
            End If
        End Get

    End Property

    ' Defines a list of ProjectListViewItems used to populate the lvProjects
    ' Box.  This list is filtered to set the lvProjects list during a search.

    Private mvarProjectListViewItems As New List(Of ListViewItem)
    ''' <summary>
    ''' Initialize appends to this list rather than replacing it. SearchProjects always filters from
    ''' this full list, never from what lvProjects currently shows, so clearing the search brings
    ''' every item back.
    ''' </summary>
    Public Property ProjectListViewItems As List(Of System.Windows.Forms.ListViewItem)
        Get
            Return mvarProjectListViewItems
        End Get
        Set(value As List(Of System.Windows.Forms.ListViewItem))
            mvarProjectListViewItems = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps only server projects of the given type and removes the parent project, so the parent
    ''' never appears among the choices. qtParentProject must not be Nothing, because its ProjectID
    ''' is read.
    ''' </summary>
    Public Sub Initialize(ByVal intProjectType As VeltaLiaProjectType, ByVal qtParentProject As VeltaLiaProject)

        Dim listProjects As VeltaLiaProjectList
        Dim strProjectFile As String

        strProjectFile = ""

        listProjects = VeltaLiaProjectList.GetServerProjectList(strProjectFile).GetProjectsByType(intProjectType)
        listProjects.RemoveProjectById(qtParentProject.ProjectID)
        Me.Initialize(listProjects)

    End Sub

    Public Sub Initialize(ByVal listProjects As VeltaLiaProjectList)

        Dim listViewItem As ListViewItem

        With Me.lvProjects

            ' The image list has to be set so that each item's ImageKey, taken from
            ' DisplayImageName, resolves to an icon.
            .SmallImageList = VeltaLiaGlobals.Current.IStudioForm.Images

            For Each qtProject As VeltaLiaProject In listProjects

                listViewItem = New System.Windows.Forms.ListViewItem(qtProject.ProjectName)
                listViewItem.ImageKey = qtProject.DisplayImageName
                listViewItem.Tag = qtProject
                ProjectListViewItems.Add(listViewItem)

            Next

        End With

        ' The first fill goes through the same filter, so any text already in txtSearch applies
        ' right away.
        SearchProjects()

        ' The list was just rebuilt with nothing selected, so OK starts disabled until
        ' lvProjects_SelectedIndexChanged turns it on.
        Me.btnOK.Enabled = False

    End Sub

    ''' <summary>Filters the project ListViewItems based on the search text.</summary>
    Private Sub SearchProjects()

        Dim listViewItems As List(Of ListViewItem)

        listViewItems = Me.ProjectListViewItems

        Dim filteredListviewItems As List(Of ListViewItem)

        filteredListviewItems = VeltaLiaProjectList.FilterProjectListViewItems(listViewItems, Me.txtSearch.Text, Nothing)

        ' BeginUpdate and EndUpdate batch the redraw, so the clear, re-add and sort are painted
        ' once rather than item by item.
        Me.lvProjects.BeginUpdate()
        ' Clearing detaches the stored item objects from the list view, which lets the same
        ' objects be added again below.
        Me.lvProjects.Items.Clear()
        For Each item In filteredListviewItems
            Me.lvProjects.Items.Add(item)
        Next
        ' Sorting runs after every filter, because re-added items come in filter order.
        Me.lvProjects.Sort()
        Me.lvProjects.EndUpdate()
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub lvProjects_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvProjects.SelectedIndexChanged
        Me.btnOK.Enabled = Me.lvProjects.SelectedItems.Count > 0
    End Sub

    Private Sub txtSearch_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSearch.TextChanged
        SearchProjects()
    End Sub

End Class
