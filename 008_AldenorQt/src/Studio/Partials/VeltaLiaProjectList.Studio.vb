' Adds selection helpers to the project list: picking projects by where they live, listing the
' project folders found in the local projects path, and filtering list view items by search text,
' type and template flag. The filter overload here runs the base text-and-type filter first and
' then narrows the result by template.
Imports Aldenor.IO

Namespace Node.Projects
    Partial Public Class VeltaLiaProjectList

        ''' <summary>The template choice of the project list filter (the tags of its combobox).</summary>
        Public Enum FilterProjectTemplates
            ''' <summary>
            ''' Unset leaves templates unfiltered; the other two values keep only non-templates or
            ''' only templates.
            ''' </summary>
            Unset = 0
            HideTemplates = 1
            OnlyTemplates = 2
        End Enum

        ''' <summary>
        ''' LocalProjects are the projects only on this computer, ServerProjects the ones the server
        ''' holds too; any other locale matches exactly.
        ''' </summary>
        Public Function GetProjectsByLocale(intLocale As VeltaLiaProjectLocale) As VeltaLiaProjectList
            Dim list As New VeltaLiaProjectList
            For Each qtProject As VeltaLiaProject In Me
                Dim boolMatch As Boolean
                ' The two grouping values each cover stored locales. A project held both locally
                ' and on the server counts as a server project, not a local one.
                Select Case intLocale
                    Case VeltaLiaProjectLocale.LocalProjects
                        boolMatch = qtProject.ProjectLocale = VeltaLiaProjectLocale.LocalOnly
                    Case VeltaLiaProjectLocale.ServerProjects
                        boolMatch = qtProject.ProjectLocale = VeltaLiaProjectLocale.LocalAndServer OrElse qtProject.ProjectLocale = VeltaLiaProjectLocale.ServerOnly
                    Case Else
                        boolMatch = qtProject.ProjectLocale = intLocale
                End Select
                If boolMatch Then list.Add(qtProject)
            Next
            Return list
        End Function

        ''' <summary>Every project in the local projects folder.</summary>
        Public Shared Function GetLocalProjectList() As VeltaLiaProjectList
            Dim projectList As New VeltaLiaProjectList
            Dim directories As String() = SwDirectory.DirectoryGetDirectories(VeltaLiaGlobals.Current.MappedLocalProjectPath)
            ' No directory list gives an empty list. Folders that are not project folders are
            ' skipped.
            If directories Is Nothing Then Return projectList
            For Each strDirectory As String In directories
                If Not VeltaLiaProject.IsProjectFolder(strDirectory) Then Continue For
                Dim qtProject As New VeltaLiaProject
                qtProject.InitializeFromLocalFolder(strDirectory)
                projectList.Add(qtProject)
            Next
            Return projectList
        End Function

        ''' <summary>The server's projects; the local copies of server projects are found by the list itself.</summary>
        Public Shared Function GetServerProjectList(ByRef strError As String, listLocalServerProjects As VeltaLiaProjectList) As VeltaLiaProjectList
            Return GetServerProjectList(strError)
        End Function

        Public Shared Function FilterProjectListViewItems(listToFilter As List(Of ListViewItem), strSearchText As String, listProjectTypes As List(Of VeltaLiaProjectType), boolAllTypes As Boolean, intTemplates As FilterProjectTemplates) As List(Of ListViewItem)
            ' With boolAllTypes, the type list is replaced by Nothing before the base filter runs.
            Dim listFiltered As List(Of ListViewItem) = FilterProjectListViewItems(listToFilter, strSearchText, If(boolAllTypes, Nothing, listProjectTypes))
            If intTemplates = FilterProjectTemplates.Unset Then Return listFiltered
            Dim boolWantTemplates As Boolean = (intTemplates = FilterProjectTemplates.OnlyTemplates)
            ' Items whose Tag is not a VeltaLiaProject are dropped whenever a template choice is
            ' set. For example, OnlyTemplates keeps only items whose project has
            ' IsNewProjectTemplate True.
            Return listFiltered.FindAll(Function(lvi) TypeOf lvi.Tag Is VeltaLiaProject AndAlso DirectCast(lvi.Tag, VeltaLiaProject).IsNewProjectTemplate = boolWantTemplates)
        End Function

    End Class
End Namespace
