' Represents a project folder as a tree node that keeps the folder's on-disk name apart from its
' display text. When names carry a two-digit type prefix, assigning FolderActualName splits the
' prefix into FolderType and the rest into Text. It then picks icons for that type from the folder
' type table in DsGlobals.Current. Full and relative paths are built by recursing up through
' parent nodes. Lookups and re-sorting work on the actual names of direct children, so every child
' of these nodes must itself be a ProjectTreeNode.
Imports Aldenor.Types.Enumerated
Imports Aldenor.IO
Imports Aldenor.Data
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports Microsoft.Office.Interop

' CLASS: Project Tree Node
Public Class ProjectTreeNode
	Inherits System.Windows.Forms.TreeNode


	' vars
	Private mvarFolderActualName as String  ' the real name from the .def file
	Private mvarFolderRelativePath as String  ' used when creating a network project
	Private mvarHasFolderTypePrefix as Boolean
	Private mvarFolderType as String
	''' <summary>
	''' Returned as the full path whenever the current project has a DsLauncher; it defaults to
	''' empty.
	''' </summary>
	Private mvarHardcodedActualPath as String = String.Empty


	' construction/Initialization
	Public Sub New(ByVal tnParent as ProjectTreeNode, _
					ByVal strFolderActualName as String, _
					ByVal boolHasFolderTypePrefix as Boolean )
		' Attaching to the parent first lets the FolderActualName assignment below reach the
		' parent. HasFolderTypePrefix must be set before the name because the name setter reads
		' it.
		If tnParent IsNot Nothing Then
			tnParent.Nodes.Add( Me )
		End If
		Me.HasFolderTypePrefix = boolHasFolderTypePrefix
		Me.FolderActualName =  strFolderActualName
	End Sub


	'Properites
	Public Property HasFolderTypePrefix() as Boolean
		Get
			Return( mvarHasFolderTypePrefix)
		End Get
		Set( ByVal Value As Boolean)
			mvarHasFolderTypePrefix = Value
		End Set
	End Property

	Public Property FolderType() as String
		Get
			Return( mvarFolderType)
		End Get
		Set( ByVal Value As String)
			mvarFolderType = Value
		End Set
	End Property

	Public Property HardcodedActualPath() as String
		Get
			Return( mvarHardcodedActualPath  )
		End Get
		Set( ByVal strHardcodedActualPath As String)
			mvarHardcodedActualPath  = strHardcodedActualPath
		End Set
	End Property

	' this returns the parent which is a ProjectTreeNode
	Public ReadOnly Property ParentProjectTreeNode() As ProjectTreeNode
		Get
			' CType throws InvalidCastException if the parent is a plain TreeNode, and returns
			' Nothing at the root.
			Return ( CType( Me.Parent, ProjectTreeNode) )
		End Get
	End Property

	Public Property FolderActualName() as String
		Get
			Return( mvarFolderActualName)
		End Get
		Set(ByVal value as String )
			mvarFolderActualName = value

			Dim strFolderType as String
			Dim strOldActualFullPath as String
			Dim strNewActualFullPath as String

			' "03Drawings" gives FolderType "03" and Text "Drawings". "Drawings" fails the numeric
			' test on "Dr", so it is shown whole with type "00" and the prefix flag is cleared,
			' which means later renames of this node are no longer parsed for a prefix.
			If Me.HasFolderTypePrefix = True then
				strFolderType = Left( value, 2 )
				If IsNumeric( strFolderType ) then
					Me.FolderType = strFolderType	
					Me.Text = Mid( value, 3 )
				Else
					' make sure folder has name and type extracted
					strOldActualFullPath = Me.FolderActualFullPath()
					If Me.ParentProjectTreeNode IsNot Nothing Then
						strNewActualFullPath =  Me.ParentProjectTreeNode.FolderActualFullPath() & "\00" & value
					End If
					Me.Text = mvarFolderActualName
					Me.FolderType = "00"
					Me.HasFolderTypePrefix = false
				End If
			Else
				' Unprefixed folders always get type 00.
				Me.Text = mvarFolderActualName
				Me.FolderType = "00"
			End If
			' Every rename refreshes the icons, because the folder type may have changed.
			Me.SetNormalImages()
		End Set
	End Property

	Public Sub SetNormalImages()
			' Both icons depend only on FolderType, so FolderType must already be set;
			' SetFadedImages is the counterpart that uses the faded variants.
			Me.ImageIndex = DsGlobals.Current.tblFolderTypeTable.GetImageIndex( Me.FolderType, DsFolderTypeTable.FolderImageType.Normal )
			Me.SelectedImageIndex = DsGlobals.Current.tblFolderTypeTable.GetImageIndex( Me.FolderType, DsFolderTypeTable.FolderImageType.Selected )
	End Sub

	Public Sub SetFadedImages()
			Me.ImageIndex = DsGlobals.Current.tblFolderTypeTable.GetImageIndex( Me.FolderType, DsFolderTypeTable.FolderImageType.Faded )
			Me.SelectedImageIndex = DsGlobals.Current.tblFolderTypeTable.GetImageIndex( Me.FolderType, DsFolderTypeTable.FolderImageType.SelectedFaded )
	End Sub

	' starts from the root of the tree, at controlInventry, and
	'	works down the tree to the current node.
	' The folder path returned is the full file system path of the current folder (tree node).
	Public Function  FolderActualFullPath() As String
		' special case, if no project exists (as in when creating first project)
		If Not DsGlobals.Current.Project.DsLauncher Is Nothing Then
			' Whenever the current project has a DsLauncher, the hardcoded path is returned
			' without consulting the tree, so the result stays empty unless HardcodedActualPath
			' was set.
			Return HardcodedActualPath
		Else
			' The root's path is the project root path joined with the root's actual name and
			' passed through SwFile.FileSpecGetParent. Each child appends a backslash and its own
			' actual name, prefix included, to its parent's result.
			If Me.Parent Is Nothing Then
				' will return the root default folder
				Return SwFile.FileSpecGetParent( DsGlobals.Current.Project.ProjectRootPath() & "\" & Me.FolderActualName, 1, False )
			Else
				Return Me.ParentProjectTreeNode.FolderActualFullPath() & "\" & Me.FolderActualName
			End If
		End If
	End Function

	Public Function FolderActualRelativePath() As String
		' The root contributes nothing, so for root > 01Parts > 02Bolts the result is
		' 01Parts\02Bolts, with no leading backslash.
		If Me.Parent Is Nothing Then
			Return String.Empty
		ElseIf Me.Parent.Parent Is Nothing Then
			Return Me.FolderActualName
		Else
			Return Me.ParentProjectTreeNode.FolderActualRelativePath() & "\" & Me.FolderActualName
		End If
	End Function

	Public Function ChildFolderExists( ByVal strChildFolderActualName As String) As Boolean
		Dim tnChildNode As ProjectTreeNode
		For Each tnChildNode In Me.Nodes
			' Only direct children are compared, by actual name including any type prefix.
			If tnChildNode.FolderActualName = strChildFolderActualName then
				Return( True)
			End If
		Next

		Return( false)
	End Function

	Public Function FindRelativeActualChildPath(ByVal strRelativeActualPath As String) As ProjectTreeNode
		Dim tnChildNode As ProjectTreeNode
		Dim intPosBackslash As Integer
		Dim strChildFolderActualName As String

		' Splits at the first backslash: 01Parts\02Bolts matches child 01Parts and then asks that
		' child for 02Bolts. The first child with a matching name is followed, and Nothing comes
		' back as soon as any segment has no match.
		intPosBackslash = InStr(strRelativeActualPath, "\")
		If intPosBackslash = 0 Then
			strChildFolderActualName = strRelativeActualPath
		Else
			strChildFolderActualName = Left(strRelativeActualPath, intPosBackslash - 1)
			strRelativeActualPath = Mid(strRelativeActualPath, intPosBackslash + 1)
		End If
		For Each tnChildNode In Me.Nodes
			If tnChildNode.FolderActualName = strChildFolderActualName Then
				If intPosBackslash = 0 Then
					Return tnChildNode
				Else
					Return tnChildNode.FindRelativeActualChildPath(strRelativeActualPath)
				End If
			End If
		Next

		' return failure
		Return Nothing
	End Function

    Public Sub ResortChildrenOnFolderActualName()
        ' Requires the node to be in a TreeView; BeginUpdate and EndUpdate hold off repainting
        ' while the children are removed and re-added.
        Me.TreeView.BeginUpdate()

        Dim tnChildNode As ProjectTreeNode
        ' The arrays are declared with upper bound Count, one slot more than there are children,
        ' so the spare slot keeps a Nothing name and a Nothing node. Nothing names sort first, and
        ' the empty slot is skipped when the nodes are re-added.
        Dim ptnChildNodes( Me.Nodes.Count) As ProjectTreeNode
        Dim strFolderActualNames( Me.Nodes.Count) As String

        For Each tnChildNode In Me.Nodes
            ptnChildNodes(tnChildNode.Index) = tnChildNode
            strFolderActualNames( tnChildNode.Index) = tnChildNode.FolderActualName
        Next
        ' The children are cleared before being re-added, because a node that is already in a
        ' collection cannot be added again.
        Me.Nodes.Clear()

        ' Sorting the name array reorders the node array in step, using the default string
        ' comparer.
        Array.Sort(strFolderActualNames, ptnChildNodes)
        For Each tnChildNode In ptnChildNodes
            If Not tnChildNode Is Nothing Then
                Me.Nodes.Add(tnChildNode)
            End If
        Next

        Me.TreeView.EndUpdate()
    End Sub

End Class
