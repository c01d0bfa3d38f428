''' <summary>
''' Shared helpers for project folders. They load the folder type table from the project database
''' and collect folders whose two-character type code the table marks as search directories, either
''' by walking the disk below a root path or by walking a ProjectTreeNode tree. The path helpers
''' strip the same two-character codes from each path segment.
''' </summary>
Public Class DsProject
   ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
   '   Project file
   ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
   Public Shared Function LoadFolderTypeTable(ByVal swConnProject As Data.SwDbConnection, ByRef strError As String, Optional ByVal imlImageList As System.Windows.Forms.ImageList = Nothing) As DsFolderTypeTable
      Dim bCloseWhenDone As Boolean

      ' The flag that Open sets is passed back to Close, so the connection's open state is handled
      ' by that pair; Close runs before the result is checked.
      Dim swCmdProject As Data.SwDbCommand = swConnProject.Open(bCloseWhenDone, strError)
      ' The LEFT JOIN keeps folder types that have no filter (strFilter is null) and repeats a
      ' type once for each of its filter rows.
      Dim dt As DataTable = swCmdProject.ExecuteDataTable("SELECT tblFolderTypes.*, tblFolderTypesFilters.strFilter FROM tblFolderTypes LEFT JOIN tblFolderTypesFilters ON tblFolderTypes.strCode = tblFolderTypesFilters.strCode", "FolderTypes", strError)
      swConnProject.Close(bCloseWhenDone)
      If dt Is Nothing Then
         Return Nothing
      Else
			Return New DsFolderTypeTable(dt, imlImageList, Nothing)
      End If
   End Function

   Public Shared Function GetSystemFolderList(ByVal strRootPath As String, ByVal tblFolderTypeTable As DsFolderTypeTable) As ArrayList
      Dim alFolderList As New ArrayList
      GetSystemFolderList(strRootPath, "", alFolderList, tblFolderTypeTable)
      Return alFolderList
   End Function

   Private Shared Sub GetSystemFolderList(ByVal strRootPath As String, ByVal strRelativePath As String, ByVal alFolderList As ArrayList, ByVal tblFolderTypeTable As DsFolderTypeTable)
      ' strPath is the root on the first call and root\relative below it.
      Dim strPath As String = strRootPath & Types.SwString.IIf(strRelativePath <> "", "\" & strRelativePath, "")
      For Each strFolderPath As String In System.IO.Directory.GetDirectories(strPath)
         Dim strFolderName As String = IO.SwFile.FileSpecFileName(strFolderPath)
         Dim strFolderCode As String = Microsoft.VisualBasic.Left(strFolderName, 2)
         If tblFolderTypeTable.GetIsSearchDirectory(strFolderCode) Then
            Dim strAddFolder As String = IO.SwFile.FileSpecRelativeTo(strFolderPath, strRootPath, False)
            alFolderList.Add(strAddFolder)
         End If
         ' Recursion enters every subfolder, whether it matched or not, so a search folder nested
         ' under a non-search folder is still found.
         GetSystemFolderList(strRootPath, strRelativePath & Types.SwString.IIf(strRelativePath <> "", "\", "") & strFolderName, alFolderList, tblFolderTypeTable)
			Next
   End Sub

   Public Shared Function GetSystemFolderList(ByVal tnRoot As ProjectTreeNode, ByVal tblFolderTypeTable As DsFolderTypeTable) As ArrayList
      Dim alFolderList As New ArrayList
      SsTestGetSystemFolderList(tnRoot, alFolderList, tblFolderTypeTable)
      Return alFolderList
   End Function

   Private Shared Sub SsTestGetSystemFolderList(ByVal tn As ProjectTreeNode, ByVal alFolderList As ArrayList, ByVal tblFolderTypeTable As DsFolderTypeTable)
      Dim strFolderName As String = tn.FolderType
      Dim strFolderCode As String = Microsoft.VisualBasic.Left(strFolderName, 2)
      ' Same test as the disk walk: the first two characters of FolderType pick the table entry.
      If tblFolderTypeTable.GetIsSearchDirectory(strFolderCode) Then
         Dim strFolderPath As String = IO.SwFile.FileSpecFileName(tn.HardcodedActualPath)
         alFolderList.Add(strFolderPath)
      End If
      For Each tnChild As ProjectTreeNode In tn.Nodes
         SsTestGetSystemFolderList(tnChild, alFolderList, tblFolderTypeTable)
      Next
   End Sub

#Region "File Path"
   Public Shared Function RemoveFolderCodesFromPath(ByVal strFolderPath As String) As String
      '   Build array of the path strFolderPath
      Dim aPath As String() = strFolderPath.Split(New Char() {"\"c})
      Dim i As Integer = 0
      For i = 0 To aPath.Length - 1
         '   Remove folder code from each path segment
         aPath(i) = Mid(aPath(i), 3)
      Next i
      '   Convert path segment array back into a path
      Return String.Join("\", aPath)
   End Function

	Public Shared Function RemoveFolderCodesFromFilePath(ByVal strFilePath As String) As String
		If strFilePath = String.Empty Then
			Return String.Empty
		Else
			' Only the directory part loses its codes; the file name is appended as is.
			Return RemoveFolderCodesFromPath(IO.SwFile.FileSpecPath(strFilePath, True)) & IO.SwFile.FileSpecFileName(strFilePath)
		End If
	End Function
#End Region

End Class
