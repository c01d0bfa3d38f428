' Dialog for ticking the project groups a project belongs to. Initialize must run before the form
' is used: it builds the group tree, pre-checks the project's current groups and only then
' attaches the check handlers. Each later check or uncheck adds the project to, or removes it
' from, that node's group straight away. Closing the form saves the groups to XML through the tree
' manager.
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.Tree
Imports System.Windows.Forms
Imports System

Public Class VeltaLiaFormAddProjectToGroups

    Dim mvarTreeViewManager As VeltaLiaProjectGroupTreeViewManager
    Dim mvarProject As VeltaLiaProject

    Public Property Project() As VeltaLiaProject
        Get
            Return mvarProject
        End Get
        Set(ByVal value As VeltaLiaProject)
            mvarProject = value
        End Set
    End Property

    Public Property TreeViewManager() As VeltaLiaProjectGroupTreeViewManager
        Get
            Return mvarTreeViewManager
        End Get
        Set(ByVal value As VeltaLiaProjectGroupTreeViewManager)
            mvarTreeViewManager = value
        End Set
    End Property

#Region " Initialization "

    Public Sub Initialize(ByVal qtProject As VeltaLiaProject, ByVal listServerProjects As VeltaLiaProjectList)
        Me.Project = qtProject

        Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        Me.TreeViewManager = New VeltaLiaProjectGroupTreeViewManager(Me.tvGroups, listServerProjects, False)
        Me.tvGroups.CheckBoxes = True

        ' Runs before the handlers are attached, so pre-checking the existing groups does not call
        ' AddProject or RemoveProject.
        Me.TreeViewManager.SetGroupsAsCheckedForProject(qtProject)

        AddHandler Me.tvGroups.BeforeCheck, New TreeViewCancelEventHandler(AddressOf tvGroups_BeforeCheck)
        AddHandler Me.tvGroups.AfterCheck, New TreeViewEventHandler(AddressOf tvGroups_AfterCheck)
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Runs on every close, including the window's close button, so changes are saved without
    ''' pressing Done. TreeViewManager must already be set by Initialize.
    ''' </summary>
    Private Sub VeltaLiaFormAddProjectToGroups_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.TreeViewManager.SaveGroupsToXml()
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Top-level nodes cannot be checked; only child nodes can take a check.
    ''' </summary>
    Private Sub tvGroups_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        If e.Node.Parent Is Nothing Then
            e.Cancel = True
        End If
    End Sub

    Private Sub tvGroups_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        ' Every checkable node must be a VeltaLiaProjectGroupTreeNode, or this cast throws
        ' InvalidCastException.
        Dim treeNode As VeltaLiaProjectGroupTreeNode = CType(e.Node, VeltaLiaProjectGroupTreeNode)

        ' The group change is applied as soon as the box changes, and the XML is only saved when
        ' the form closes.
        If treeNode.Checked Then
            treeNode.ProjectGroup.AddProject(Me.Project, True)
        Else
            treeNode.ProjectGroup.RemoveProject(Me.Project)
        End If

    End Sub

#End Region

End Class
