' Builds and persists a tree of project groups, each holding member projects and child groups, and
' shows that tree in a Windows Forms tree view. Groups are loaded either from the group and
' association tables in the database, or from an XML file that is read from the network share and
' cached on the local machine. Edits such as create, rename, reorder, move and delete write
' straight to the database and also change the in-memory tree, while SaveToXml rewrites the whole
' tree into the server XML file. Parent links are set only through AddChildGroup or
' MoveToNewParent, and GetFullPath and the Path column depend on those links.
Imports System.Xml
Imports System.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.IO
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Server

Public Class VeltaLiaProjectGroup
    Private mvarGroupId As Integer
    Private mvarGroupName As String
    Private mvarPath As String
    ''' <summary>
    ''' Object link to the parent, used by GetFullPath and by removal from the parent's list. It is
    ''' set only by AddChildGroup and MoveToNewParent, so it can stay Nothing while
    ''' mvarParentGroupId holds a nonzero ID.
    ''' </summary>
    Private mvarParentGroup As VeltaLiaProjectGroup
    Private mvarChildGroups As VeltaLiaProjectGroupList
    Private mvarDisplayOrder As Integer
    ''' <summary>
    ''' Persisted parent ID, where 0 marks a top-level group. LoadGroupsFromDatabase uses it to
    ''' rebuild the mvarParentGroup links.
    ''' </summary>
    Private mvarParentGroupId As Integer
    Private mvarMemberProjects As VeltaLiaProjectList
    Public Event MemberProjectListChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Property ParentGroupId() As Integer
        Get
            Return mvarParentGroupId
        End Get
        Set(ByVal Value As Integer)
            mvarParentGroupId = Value
        End Set
    End Property

    Public Property GroupId() As Integer
        Get
            Return mvarGroupId
        End Get
        Set(ByVal Value As Integer)
            mvarGroupId = Value
        End Set
    End Property

    Public Property GroupName() As String
        Get
            Return mvarGroupName
        End Get
        Set(ByVal Value As String)
            mvarGroupName = Value
        End Set
    End Property

    Public Property ParentGroup() As VeltaLiaProjectGroup
        Get
            Return mvarParentGroup
        End Get
        Set(ByVal Value As VeltaLiaProjectGroup)
            mvarParentGroup = Value
        End Set
    End Property

    Public Property Path() As String
        Get
            Return mvarPath
        End Get
        Set(ByVal Value As String)
            mvarPath = Value
        End Set
    End Property

    Public Property ChildGroups() As VeltaLiaProjectGroupList
        Get
            Return mvarChildGroups
        End Get
        Set(ByVal Value As VeltaLiaProjectGroupList)
            mvarChildGroups = Value
        End Set
    End Property

    Public Property DisplayOrder() As Integer
        Get
            Return mvarDisplayOrder
        End Get
        Set(ByVal Value As Integer)
            mvarDisplayOrder = Value
        End Set
    End Property

    Public Property MemberProjects() As VeltaLiaProjectList
        Get
            Return mvarMemberProjects
        End Get
        Set(ByVal Value As VeltaLiaProjectList)
            mvarMemberProjects = Value
        End Set
    End Property

    Public Sub New()
        mvarChildGroups = New VeltaLiaProjectGroupList
        mvarMemberProjects = New VeltaLiaProjectList
    End Sub

    ''' <summary>
    ''' Builds a group from one database row. Member projects come from the association rows whose
    ''' ProjectGroupId matches this group, and each ID is resolved against the already loaded server
    ''' project list. Child groups are not attached here; LoadGroupsFromDatabase links them
    ''' afterwards.
    ''' </summary>
    Public Sub New(ByVal dr As DataRow, ByVal listServerProjects As VeltaLiaProjectList, ByVal dtAssociations As DataTable)
        mvarChildGroups = New VeltaLiaProjectGroupList
        mvarMemberProjects = New VeltaLiaProjectList

        GroupId = SwDataRow.GetIntegerValue(dr, "GroupId")
        ParentGroupId = SwDataRow.GetIntegerValue(dr, "ParentGroupId")
        GroupName = SwDataRow.GetStringValue(dr, "GroupName")
        DisplayOrder = SwDataRow.GetIntegerValue(dr, "DisplayOrder")
        Path = SwDataRow.GetStringValue(dr, "Path")

        'add member projects
        For Each drAssoc As DataRow In dtAssociations.Select("ProjectGroupId = " & GroupId)
            Dim proj As VeltaLiaProject = listServerProjects.FindProjectById(SwDataRow.GetIntegerValue(drAssoc, "ProjectId"))

            ' Skips associations that point to a project not in the server list or to one marked
            ' Deleted, so stale rows never reach MemberProjects.
            If proj Is Nothing OrElse proj.ProjectStatus = "Deleted" Then
                Continue For
            End If

            MemberProjects.Add(proj)
        Next

    End Sub

    ''' <summary>
    ''' Builds a group and its whole subtree from a ProjectGroup element written by SaveGroupToXml.
    ''' Path is neither read nor stored in the XML, so it stays unset on groups loaded this way.
    ''' </summary>
    Public Sub New(ByVal xmlProjectGroup As XmlElement, ByVal listServerProjects As VeltaLiaProjectList)
        mvarChildGroups = New VeltaLiaProjectGroupList
        mvarMemberProjects = New VeltaLiaProjectList

        GroupId = SwXml.GetAttributeInteger(xmlProjectGroup, "GroupId")
        GroupName = SwXml.GetAttributeString(xmlProjectGroup, "GroupName")
        ParentGroupId = SwXml.GetAttributeInteger(xmlProjectGroup, "ParentGroupId")
        DisplayOrder = SwXml.GetAttributeInteger(xmlProjectGroup, "DisplayOrder")

        'load the member projects
        Dim nList As XmlNodeList = xmlProjectGroup.SelectNodes("MemberProjects/MemberProject")

        For Each xmlMemberProject As XmlElement In nList
            ' Each MemberProject element's inner text is a project ID. The same missing-or-Deleted
            ' filter used for database loading applies here.
            Dim proj As VeltaLiaProject = listServerProjects.FindProjectById(SwInteger.Parse(xmlMemberProject.InnerText))

            If proj Is Nothing OrElse proj.ProjectStatus = "Deleted" Then
                Continue For
            End If

            MemberProjects.Add(proj)
        Next

        'load the child groups
        Dim nGroupList As XmlNodeList = xmlProjectGroup.SelectNodes("ChildGroups/ProjectGroup")

        ' Child groups are built by recursion and added straight to ChildGroups, not through
        ' AddChildGroup, so their ParentGroup stays Nothing.
        For Each xmlChildGroup As XmlElement In nGroupList
            Dim grp As New VeltaLiaProjectGroup(xmlChildGroup, listServerProjects)
            ChildGroups.Add(grp)
        Next
    End Sub

    ''' <summary>
    ''' Builds the path by recursion up the parent links. A group with no ParentGroup yields "\" and
    ''' leaves its own name out. For example, with R as the top, A as R's child and B as A's child,
    ''' R gives "\", A gives "\A\" and B gives "\A\B\".
    ''' </summary>
    Public Function GetFullPath() As String
        If ParentGroup Is Nothing Then
            Return "\"
        End If

        Return ParentGroup.GetFullPath() & GroupName & "\"
    End Function

    ''' <summary>
    ''' Loads every group row and association row, builds a group for each row, and then links each
    ''' group to its parent by ID. It returns only the groups whose ParentGroupId is 0.
    ''' </summary>
    Public Shared Function LoadGroupsFromDatabase(ByVal listServerProjects As VeltaLiaProjectList) As VeltaLiaProjectGroupList
        ' Sorting by ParentGroupId and then DisplayOrder places top-level groups first and makes
        ' each parent's children get added in display order.
        Dim strSQL As String = "SELECT * FROM VeltaLiaProjectGroups ORDER BY ParentGroupId, DisplayOrder "
        Dim strErr As String = String.Empty
        Dim result As DataTable = VeltaLiaDatabase.GetConnection.ExecuteDataTable(strSQL, "ProjectGroups", strErr)

        strSQL = "SELECT * FROM VeltaLiaProjectGroupAssociations"
        Dim dtAssociations As DataTable = VeltaLiaDatabase.GetConnection.ExecuteDataTable(strSQL, "Associations", strErr)

        Dim grpList As New VeltaLiaProjectGroupList

        For Each dr As DataRow In result.Rows
            Dim grp As New VeltaLiaProjectGroup(dr, listServerProjects, dtAssociations)
            grpList.Add(grp)
        Next

        Dim retVal As New VeltaLiaProjectGroupList

        ' This second pass runs only after every group exists, so a child can find its parent no
        ' matter which row came first.
        For Each p As VeltaLiaProjectGroup In grpList
            If p.ParentGroupId = 0 Then
                retVal.Add(p)
            Else
                Dim parentGrp As VeltaLiaProjectGroup = grpList.FindByGroupId(p.ParentGroupId)

                ' A group whose parent ID matches no loaded group is dropped from the result
                ' entirely.
                If parentGrp Is Nothing Then
                    Continue For
                End If

                parentGrp.AddChildGroup(p)
            End If
        Next

        Return retVal
    End Function

    ''' <summary>
    ''' When the network is up, reads the server XML file and copies it over the local copy so it
    ''' can be used offline. Without the network, reads the local copy.
    ''' </summary>
    Public Shared Function LoadGroupsFromXml(ByVal listServerProjects As VeltaLiaProjectList) As VeltaLiaProjectGroupList
        Dim listRetVal As New VeltaLiaProjectGroupList
        'try loading XML from server
        If VeltaLiaGlobals.Current.NetworkAvailable AndAlso Not SwFile.FileExists(GetServerXmlPath()) Then
            Return listRetVal
        End If

        Dim strError As String = ""
        Dim xmlDoc As XmlDocument
        If VeltaLiaGlobals.Current.NetworkAvailable Then
            xmlDoc = SwXml.Load(GetServerXmlPath, strError)
            SwFile.FileCopy(GetServerXmlPath(), GetLocalXmlPath, True)
        Else
            xmlDoc = SwXml.Load(GetLocalXmlPath, strError)
        End If

        ' A load failure leaves xmlDoc as Nothing, and an empty list is returned with no error
        ' reported.
        If xmlDoc Is Nothing Then
            Return listRetVal
        End If

        Dim rootNodes As XmlNodeList = xmlDoc.SelectNodes("ProjectGroups/ProjectGroup")

        For Each xmlRootNode As XmlElement In rootNodes
            Dim grp As New VeltaLiaProjectGroup(xmlRootNode, listServerProjects)
            listRetVal.Add(grp)
        Next

        Return listRetVal
    End Function

    Protected Shared Function GetServerXmlPath() As String
        Return VeltaLiaGlobals.Current.NetworkRootPath & "\System Config\ProjectGroups.xml"
    End Function

    Protected Shared Function GetLocalXmlPath() As String
        Return SwFile.ApplicationPathWithTrailingSlash() & "ProjectGroups.xml"
    End Function

    ''' <summary>
    ''' The passed group's own record is not written. Only its children become top-level
    ''' ProjectGroup elements, which matches the list that LoadGroupsFromXml returns.
    ''' </summary>
    Public Shared Sub SaveToXml(ByVal rootProjectGroup As VeltaLiaProjectGroup)
        'Saves a list of project groups to an XML file on the server
        Dim xmlDoc As New XmlDocument
        Dim xmlRoot As XmlElement = SwXml.CreateElementNode(xmlDoc, "ProjectGroups")
        xmlDoc.AppendChild(xmlRoot)

        'for each top-level project group, call the save function that will recurse itself if necessary
        For Each grp As VeltaLiaProjectGroup In rootProjectGroup.ChildGroups
            grp.SaveGroupToXml(xmlRoot)
        Next

        ' Makes sure the network config folder exists before saving into it.
        SwDirectory.DirectoryEnsureExists(VeltaLiaGlobals.Current.NetworkSystemConfigPath(False))
        SwXml.Save(xmlDoc, GetServerXmlPath)
    End Sub

    ''' <summary>
    ''' Appends this group as a ProjectGroup element under xmlParent, with its member project IDs
    ''' and, through recursion, all of its descendants.
    ''' </summary>
    Public Sub SaveGroupToXml(ByVal xmlParent As XmlElement)
        'Saves an individual project group to XML
        Dim xmlGrp As XmlElement = SwXml.CreateChildElementNode(xmlParent, "ProjectGroup")

        SwXml.SetAttributeValue(xmlGrp, "GroupId", GroupId.ToString, True)
        SwXml.SetAttributeValue(xmlGrp, "GroupName", GroupName, True)
        SwXml.SetAttributeValue(xmlGrp, "ParentGroupId", ParentGroupId.ToString, True)
        SwXml.SetAttributeValue(xmlGrp, "DisplayOrder", DisplayOrder.ToString, True)

        'add the member projects to XML
        Dim xmlMP As XmlElement = SwXml.CreateChildElementNode(xmlGrp, "MemberProjects")

        For Each p As VeltaLiaProject In MemberProjects
            SwXml.AppendNamedNode(xmlMP, "MemberProject", p.ProjectID.ToString)
        Next

        'add the child folders to XML
        Dim xmlCG As XmlElement = SwXml.CreateChildElementNode(xmlGrp, "ChildGroups")

        For Each grp As VeltaLiaProjectGroup In ChildGroups
            grp.SaveGroupToXml(xmlCG)
        Next
    End Sub

    ''' <summary>
    ''' Keeps the two-way link in step: the parent lists the child and the child points back to the
    ''' parent. ParentGroupId is not changed here.
    ''' </summary>
    Public Sub AddChildGroup(ByVal projectGroup As VeltaLiaProjectGroup)
        'Add the child group
        Me.ChildGroups.Add(projectGroup)

        'set the parent group
        projectGroup.ParentGroup = Me
    End Sub

    ''' <summary>
    ''' Attaches the new group to its parent before building the INSERT, because GetFullPath needs
    ''' ParentGroup in order to store the right Path. On a database error the group is detached
    ''' again and Nothing is returned, with the message left in strError.
    ''' </summary>
    Public Shared Function CreateNewGroup(ByVal strGroupName As String, _
                                            ByVal qtParentGroup As VeltaLiaProjectGroup, _
                                            ByVal intDisplayOrder As Integer, _
                                            ByRef strError As String) As VeltaLiaProjectGroup
        Dim newGroup As New VeltaLiaProjectGroup
        newGroup.GroupName = strGroupName
        newGroup.DisplayOrder = intDisplayOrder
        newGroup.ParentGroupId = 0

        If Not qtParentGroup Is Nothing Then
            newGroup.ParentGroupId = qtParentGroup.GroupId
            qtParentGroup.AddChildGroup(newGroup)
        End If

        Dim strSQL As String = "INSERT INTO VeltaLiaProjectGroups (ParentGroupId, GroupName, DisplayOrder, Path) VALUES (" & _
            SwString.StrSqlParam(newGroup.ParentGroupId) & _
            SwString.StrSqlParam(strGroupName) & _
            SwString.StrSqlParam(intDisplayOrder) & _
            SwString.StrSqlParam(newGroup.GetFullPath, True) & _
            "); SELECT @@IDENTITY"

        Dim intID As Integer = VeltaLiaDatabase.GetConnection.ExecuteScalarInteger(strSQL, strError)

        If strError <> String.Empty Then
            If Not qtParentGroup Is Nothing Then
                qtParentGroup.ChildGroups.Remove(newGroup)
            End If

            Return Nothing
        End If

        newGroup.GroupId = intID
        Return newGroup
    End Function

    ''' <summary>
    ''' Deletes the whole subtree depth-first, removing the group rows and their association rows,
    ''' and then detaches this group from its parent. Database errors are ignored.
    ''' </summary>
    Public Sub DeleteGroup()
        'delete the children folders
        For Each grp As VeltaLiaProjectGroup In ChildGroups.ToArray()
            grp.DeleteGroup()
        Next

        'Delete the group itself
        Dim strSQL As String = "DELETE FROM VeltaLiaProjectGroups WHERE GroupId = " & GroupId
        Dim strErr As String = String.Empty
        VeltaLiaDatabase.GetConnection.ExecuteNonQuery(strSQL, strErr)

        'Delete member projects
        strSQL = "DELETE FROM VeltaLiaProjectGroupAssociations WHERE ProjectGroupId = " & GroupId
        VeltaLiaDatabase.GetConnection.ExecuteNonQuery(strSQL, strErr)

        If Not ParentGroup Is Nothing Then
            ParentGroup.ChildGroups.Remove(Me)
        End If
    End Sub

    ''' <summary>
    ''' Only this group's row is updated. Descendants keep their stored Path values, even though
    ''' their GetFullPath results now include the new name.
    ''' </summary>
    Public Sub UpdateGroupName(ByVal strGroupName As String)
        GroupName = strGroupName
        UpdateDatabaseRecord()
    End Sub

    Public Sub UpdateDisplayOrder(ByVal intDisplayOrder As Integer)
        DisplayOrder = intDisplayOrder
        UpdateDatabaseRecord()
    End Sub

    ''' <summary>
    ''' Rewrites this group's parent ID, name, path and display order in a single UPDATE, taking
    ''' Path from the current GetFullPath, so the parent link must already be correct when this is
    ''' called.
    ''' </summary>
    Public Sub UpdateDatabaseRecord()
        Dim strSQL As String = "UPDATE VeltaLiaProjectGroups SET ParentGroupId = " & _
            SwString.StrSqlParam(ParentGroupId) & _
            "GroupName = " & SwString.StrSqlParam(GroupName) & _
            "Path = " & SwString.StrSqlParam(GetFullPath) & _
            "DisplayOrder = " & SwString.StrSqlParam(DisplayOrder, True) & _
            " WHERE GroupId = " & GroupId
        Dim strErr As String = String.Empty
        VeltaLiaDatabase.GetConnection.ExecuteNonQuery(strSQL, strErr)
    End Sub

    ''' <summary>
    ''' Detaches the group from its old parent, attaches it to the new one and places it last. For
    ''' example, if the new parent already had 3 children, DisplayOrder becomes 4.
    ''' </summary>
    Public Sub MoveToNewParent(ByVal qtNewParentGroup As VeltaLiaProjectGroup)
        If Not ParentGroup Is Nothing Then
            ParentGroup.ChildGroups.Remove(Me)
        End If

        ParentGroup = qtNewParentGroup
        ParentGroupId = qtNewParentGroup.GroupId
        ' The count must be read after this Add so that it includes the moved group.
        ParentGroup.ChildGroups.Add(Me)

        DisplayOrder = ParentGroup.ChildGroups.Count

        UpdateDatabaseRecord()
    End Sub

    ''' <summary>
    ''' The in-memory list is updated even if the INSERT fails, because strError is not checked.
    ''' Callers adding many projects can pass False and raise the change event once themselves.
    ''' </summary>
    Public Sub AddProject(ByVal qtProject As VeltaLiaProject, Optional ByVal boolRaiseEvents As Boolean = True)
        Dim strSQL As String = "INSERT INTO VeltaLiaProjectGroupAssociations (ProjectGroupId, ProjectId) VALUES (" & _
            SwString.StrSqlParam(GroupId) & SwString.StrSqlParam(qtProject.ProjectID, True) & "); "
        Dim strError As String = String.Empty

        VeltaLiaDatabase.GetConnection.ExecuteNonQuery(strSQL, strError)

        MemberProjects.Add(qtProject)

        If boolRaiseEvents Then
            RaiseEvent MemberProjectListChanged(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Removes the association row and the in-memory entry, and raises no MemberProjectListChanged
    ''' event.
    ''' </summary>
    Public Sub RemoveProject(ByVal qtProject As VeltaLiaProject)
        Dim strSQL As String = String.Format("DELETE FROM VeltaLiaProjectGroupAssociations WHERE ProjectGroupId = '{0}' AND ProjectId = '{1}'", _
            GroupId, qtProject.ProjectID)

        Dim strErr As String = String.Empty
        VeltaLiaDatabase.GetConnection.ExecuteNonQuery(strSQL, strErr)

        MemberProjects.Remove(qtProject)
    End Sub

    ''' <summary>
    ''' Collects projects into an accumulator list, depth-first when boolIncludeChildren is True. A
    ''' project found in more than one group appears once per group, because nothing removes
    ''' duplicates.
    ''' </summary>
    Public Function GetMemberProjects(ByVal boolIncludeChildren As Boolean, Optional ByVal listProjects As VeltaLiaProjectList = Nothing) As VeltaLiaProjectList
        If listProjects Is Nothing Then
            listProjects = New VeltaLiaProjectList
        End If

        listProjects.AddRange(MemberProjects)

        If boolIncludeChildren Then
            For Each grp As VeltaLiaProjectGroup In ChildGroups
                grp.GetMemberProjects(True, listProjects)
            Next
        End If

        Return listProjects
    End Function
End Class

''' <summary>
''' Group list with a linear search by GroupId that returns the first match, or Nothing if none
''' matches.
''' </summary>
Public Class VeltaLiaProjectGroupList
    Inherits List(Of VeltaLiaProjectGroup)

    Public Function FindByGroupId(ByVal intGroupId As Integer) As VeltaLiaProjectGroup
        For Each grp As VeltaLiaProjectGroup In Me
            If grp.GroupId = intGroupId Then
                Return grp
            End If
        Next

        Return Nothing
    End Function
End Class

Public Class VeltaLiaProjectGroupTreeNode
    Inherits System.Windows.Forms.TreeNode

    Private mvarProjectGroup As VeltaLiaProjectGroup

    Public Property ProjectGroup() As VeltaLiaProjectGroup
        Get
            Return mvarProjectGroup
        End Get
        Set(ByVal Value As VeltaLiaProjectGroup)
            mvarProjectGroup = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the collection that holds this node and its siblings. A top-level node must already
    ''' be added to a TreeView, since its sibling list comes from TreeView.Nodes.
    ''' </summary>
    Public ReadOnly Property ParentNodeList() As TreeNodeCollection
        Get
            If Not Parent Is Nothing Then
                Return Parent.Nodes
            Else
                Return TreeView.Nodes
            End If
        End Get
    End Property

    Public Sub New()
        ImageKey = "Container_Normal"
        SelectedImageKey = "Container_Selected"
    End Sub

    ''' <summary>
    ''' Builds a node for the group and, by recursion, nodes for all its descendants, taking the
    ''' node text from GroupName.
    ''' </summary>
    Public Sub New(ByVal qtProjectGroup As VeltaLiaProjectGroup)
        Me.ProjectGroup = qtProjectGroup
        Me.Text = qtProjectGroup.GroupName

        For Each child As VeltaLiaProjectGroup In qtProjectGroup.ChildGroups
            Me.Nodes.Add(New VeltaLiaProjectGroupTreeNode(child))
        Next

        ImageKey = "Container_Normal"
        SelectedImageKey = "Container_Selected"
    End Sub

    ''' <summary>
    ''' A top-level node is always checked. Any other node is checked only when the project belongs
    ''' directly to its group, and child groups are not searched.
    ''' </summary>
    Public Sub CheckNodeIfContainsProject(ByVal qtProject As VeltaLiaProject)
        Checked = Parent Is Nothing OrElse ProjectGroup.MemberProjects.Contains(qtProject)
    End Sub
End Class
