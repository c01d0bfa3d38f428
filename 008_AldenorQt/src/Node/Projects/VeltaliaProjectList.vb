' Holds a list of projects with lookup, type filtering and removal by id. Shared factories build
' such lists either by scanning the mapped local project folder or by querying the server
' database. The server path loads local projects first, then initializes each server row against
' them together with its sub-project association rows. With no network, it reuses the local
' projects and converts them with InitializeServerAsLocal. A separate helper filters list view
' items whose Tag holds a project, by search words and optionally by project type.
Imports Aldenor.IO
Imports System.Windows.Forms

Namespace Node.Projects

    Public Class VeltaLiaProjectList
        Inherits List(Of VeltaLiaProject)

        ''' <summary>
        ''' Attempts to find a given project ID
        ''' </summary>
        Public Function FindProjectById(ByVal intProjectId As Integer) As VeltaLiaProject

            Dim project As VeltaLiaProject

            ' A linear scan that returns the first project with the id, so with duplicate ids
            ' later entries are never found; Nothing when no project matches.
            For Each project In Me
                If project.ProjectID = intProjectId Then
                    Return project
                End If
            Next

            Return Nothing

        End Function


        ''' <summary>
        ''' Attempts to get projects by project type
        ''' </summary>
        Public Function GetProjectsByType(ByVal intProjectType As VeltaLiaProjectType) As VeltaLiaProjectList

            ' pList is this same list, not a copy; the result is a new list holding the same
            ' project references, empty when no type matches.
            Dim pList = Me
            Dim listProject As New VeltaLiaProjectList

            For Each project As VeltaLiaProject In pList
                If project.ProjectType = intProjectType Then
                    listProject.Add(project)
                End If
            Next

            Return listProject

        End Function

        ''' <summary>
        ''' Removes a project from the list by project id
        ''' </summary>
        Public Sub RemoveProjectById(ByVal intProjectId As Integer)

            Dim project As VeltaLiaProject
            ' Only the first project with the id is removed; when none matches, the list is left
            ' unchanged.
            Dim projectSearch As VeltaLiaProject = Nothing

            For Each project In Me

                If project.ProjectID = intProjectId Then
                    projectSearch = project
                    Exit For
                End If

            Next

            If projectSearch IsNot Nothing Then
                Remove(projectSearch)
            End If

        End Sub

        ''' <summary>
        ''' Initializes a list of local projects
        ''' </summary>
        Public Shared Function GetLocalProjectList(ByVal intLocale As VeltaLiaProjectLocale) As VeltaLiaProjectList
            Dim projectList As New VeltaLiaProjectList
            Dim directories As String() = SwDirectory.DirectoryGetDirectories(VeltaLiaGlobals.Current.MappedLocalProjectPath)
            Dim project As VeltaLiaProject

            ' A Nothing result from the directory call yields an empty list rather than Nothing.
            If directories Is Nothing Then
                Return projectList
            End If

            For Each directory As String In directories

                If VeltaLiaProject.IsProjectFolder(directory) Then
                    project = New VeltaLiaProject
                    ' Each project folder is fully initialized before its locale is compared, so
                    ' folders with other locales are still read from disk.
                    project.InitializeFromLocalFolder(directory)

                    If project.ProjectLocale = intLocale Then
                        projectList.Add(project)
                    End If

                End If

            Next

            'Return the list
            Return projectList

        End Function

        ''' <summary>
        ''' Finds a project by ID
        ''' </summary>
        Public Shared Function FindServerProjectLocally(ByVal intProjectId As Integer) As VeltaLiaProject
            ' Unlike FindProjectById, this reloads project folders from disk in order until one
            ' has the id, so its cost grows with the number of folders scanned.
            Dim directories As String() = SwDirectory.DirectoryGetDirectories(VeltaLiaGlobals.Current.MappedLocalProjectPath)
            Dim project As VeltaLiaProject = Nothing

            If directories Is Nothing Then
                Return Nothing
            End If

            For Each directory As String In directories

                If VeltaLiaProject.IsProjectFolder(directory) Then
                    project = New VeltaLiaProject
                    project.InitializeFromLocalFolder(directory)
                    If project.ProjectID = intProjectId Then
                        Return project
                    End If
                End If

            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Initializes a list of projects based in a query
        ''' </summary>
        Public Shared Function GetServerProjectList(ByRef strError As String) As VeltaLiaProjectList

            Dim projectList As New VeltaLiaProjectList
            ' Local projects are loaded before the network check because they serve both to pair
            ' with server rows and as the offline result.
            Dim projectsLocal As VeltaLiaProjectList = GetLocalProjectList(VeltaLiaProjectLocale.LocalAndServer)
            Dim db As Data.SwDbConnection
            Dim dtProjects As DataTable
            Dim dtSubProjects As DataTable
            Dim strSql As String
            Dim projectRow As DataRow
            Dim projectRowSub() As DataRow
            Dim project As VeltaLiaProject

            If VeltaLiaGlobals.Current.NetworkAvailable Then


                db = Server.VeltaLiaDatabase.GetConnection
                strSql = "SELECT * FROM qryVeltaLiaProjectsEx"
                ' strError is ByRef and passed to each query; if either table comes back Nothing
                ' the method returns Nothing rather than an empty list, so callers must check for
                ' it.
                dtProjects = db.ExecuteDataTable(strSql, "Projects", strError)

                If dtProjects Is Nothing Then
                    Return Nothing
                End If

                strSql = "SELECT * FROM VeltaLiaSubProjectAssociations"
                dtSubProjects = db.ExecuteDataTable(strSql, "SubProject", strError)

                If dtSubProjects Is Nothing Then
                    Return Nothing
                End If

                If dtProjects.Rows.Count > 0 Then
                    For Each projectRow In dtProjects.Rows
                        project = New VeltaLiaProject
                        ' Picks the association rows whose SubProjectId equals this row's
                        ' ProjectId; for ProjectId 12 the filter is "SubProjectId = 12".
                        projectRowSub = dtSubProjects.Select("SubProjectId = " & Data.SwDataRow.GetIntegerValue(projectRow, "ProjectId", 0, 0))
                        project.InitializeFromServer(projectRow, projectsLocal, projectRowSub)
                        projectList.Add(project)
                    Next
                End If

            Else 'If we don't have a network connection, use local projects

                ' Offline, the returned list is the local list object itself, and each of its
                ' projects is changed in place.
                projectList = projectsLocal
                For Each project In projectList
                    project.InitializeServerAsLocal()
                Next

            End If

            'Return the projects
            Return projectList

        End Function

        ''' <summary>
        ''' Filters a listview item list
        ''' </summary>
        Public Shared Function FilterProjectListViewItems(ByVal listToFilter As List(Of ListViewItem), ByVal strSearchText As String, Optional ByVal listProjectTypes As List(Of VeltaLiaProjectType) = Nothing) As List(Of ListViewItem)

            Dim listFilterred As New List(Of ListViewItem)
            Dim strSearchLower As String = strSearchText.ToLower
            ' Splitting on single spaces keeps empty entries, so "alpha  beta" gives "alpha", "",
            ' "beta"; an empty entry matches any text because Contains("") is true.
            Dim strArray() As String = strSearchLower.Split(" "c)
            Dim strSearch As String
            Dim projectItem As ListViewItem
            Dim project As VeltaLiaProject
            Dim allTextFound As Boolean
            Dim searchText As String

            'Trim each param
            For i As Integer = 0 To strArray.Length - 1
                strArray(i) = strArray(i).Trim
            Next

            'Loop through filter list
            For Each projectItem In listToFilter

                'Get the tag
                project = projectItem.Tag

                'Set flag to true
                allTextFound = True

                'Make sure every search item is contained in the item text
                For Each searchText In strArray
                    ' Every word must occur in the lowercased item text, in any order, so "beta
                    ' al" matches an item titled "Alpha Beta".
                    If Not projectItem.Text.ToLower.Contains(searchText) Then
                        allTextFound = False
                        Exit For
                    End If
                Next

                'Only process if all text is found
                If Not allTextFound Then Continue For

                'Now try to include by project type
                If listProjectTypes Is Nothing OrElse listProjectTypes.Contains(project.ProjectType) Then
                    ' Added when no type list was given or when the tagged project's type is in
                    ' it; an empty type list therefore excludes every item.
                    listFilterred.Add(projectItem)
                End If

            Next

            'Return the filtered list
            Return listFilterred

        End Function

    End Class

End Namespace
