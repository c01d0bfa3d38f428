Imports Aldenor.IO
Imports Aldenor.Types

Namespace Aldenor.IO
Public Class SwDirectory

  ''' <summary>
  ''' Counts the number of files in the given subdirectory, as perfrmed recursively.
  ''' </summary>
  ''' <param name="strDirectoryName"></param>
  ''' <returns></returns>
  Public Shared Function CountSubDirectoryFiles(strDirectoryName As String) As Integer
    ' Recurses through every level and adds each folder's own files. Example: a folder with 2
    ' files and one subfolder holding 3 files returns 5.
    Dim intCount As Integer = 0

    ' A folder that is missing or cannot be listed gives Nothing here, so it counts as 0,
    ' including its own files.
    Dim astrSubDirs As String() = DirectoryGetDirectories(strDirectoryName)
    If astrSubDirs Is Nothing Then Return 0

    intCount += DirectoryGetFilesAsList(strDirectoryName).Count
    For Each strSubDir As String In astrSubDirs
      intCount += CountSubDirectoryFiles(strSubDir)
    Next strSubDir

    Return intCount
  End Function

  ''' <summary>
  ''' Empty string means success, otherwise the exception message. CreateDirectory also creates any
  ''' missing parent folders and does nothing if the folder already exists.
  ''' </summary>
  Public Overloads Shared Function DirectoryCreate(strDirectoryName As String) As String

    Try
      System.IO.Directory.CreateDirectory(strDirectoryName)
    Catch ex As Exception
      Return ex.Message
    End Try

    Return String.Empty

  End Function

  ''' <summary>
  ''' Moves a directory on hard disk to a new location, can be used to rename directory, too.
  ''' </summary>
  ''' <param name="strSourceDirName">Path of SourceDirectory for Move</param>
  ''' <param name="strDestDirName">Path of Destination Directory</param>
  ''' <returns>Empty string on success, error message on failure</returns>
  Public Shared Function DirectoryMove(strSourceDirName As String, strDestDirName As String) As String
    Try
      ' Checked first so an existing destination gives this fixed message instead of an exception
      ' message.
      If DirectoryExists(strDestDirName) Then
        Return "Directory already exists"
      Else
        ' Directory.Move cannot move a folder to a different volume; that failure comes back as
        ' the exception message.
        System.IO.Directory.Move(strSourceDirName, strDestDirName)
      End If
    Catch ex As Exception
      Return ex.Message
    End Try

    Return String.Empty
  End Function

  ''' <summary>
  ''' Renames a directory on hard disk.
  ''' </summary>
  ''' <returns>Empty string on success, error message on failure</returns>
  Public Shared Function RenameDirectory(strSourceDirPath As String, strNewName As String) As String
    Try
      ' strNewName must be a bare folder name, not a path; a name containing a path separator
      ' throws and its message is returned.
      Microsoft.VisualBasic.FileIO.FileSystem.RenameDirectory(strSourceDirPath, strNewName)
    Catch ex As Exception
      Return ex.Message
    End Try
    Return String.Empty
  End Function


  ''' <summary>
  ''' Deletes the specified folder.  If the folder contains files or 
  ''' subfolders and boolRecursive is FALSE, returns an error message.
  ''' Also returns an error message if the folder fails to be deleted.
  ''' </summary>
  ''' <param name="strPath"></param>
  ''' <returns></returns>
  ''' <remarks>The folder is deleted permanently.  It is not available in the Recycle Bin.</remarks>
  Public Shared Function DirectoryDelete(
      strPath As String,
      boolRecursive As Boolean) As String

    ' Do not delete if the directory doesn't exist.
    ' Consider that success.
    If Not SwDirectory.DirectoryExists(strPath) Then
      ' A missing folder is treated as already deleted, so repeated calls are harmless.
      Return String.Empty
    End If

    Try
      ' With boolRecursive False, a folder that still holds files or subfolders throws, and the
      ' message is returned.
      System.IO.Directory.Delete(strPath, boolRecursive)
      Return String.Empty
    Catch ex As Exception
      Return "Unable to delete '" & strPath & "': " & ex.Message
    End Try

  End Function

  ''' <summary>
  ''' Returns true if pathA is the same directory as pathB.
  ''' Compares the DirectoryInfo's full names, converted tolower.
  ''' </summary>
  ''' <param name="strPathA"></param>
  ''' <param name="strPathB"></param>
  ''' <returns></returns>
  Public Shared Function DirectoryEquals(strPathA As String, strPathB As String) As Boolean
    Try
      ' FullName resolves relative paths and ".." segments, so two differently written paths to
      ' one folder compare equal. A path that cannot be parsed makes the result False.
      Dim dirA As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strPathA)
      Dim dirB As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(strPathB)
      Return (dirA.FullName.ToLower = dirB.FullName.ToLower)
    Catch ex As Exception
      Return False
    End Try
  End Function
  ''' <summary>
  ''' Returns true if the specified directory exists.
  ''' </summary>
  ''' <param name="strPath"></param>
  ''' <returns></returns>
  Public Shared Function DirectoryExists(strPath As String) As Boolean
    Return System.IO.Directory.Exists(strPath)
  End Function

  ''' <summary>
  ''' Returns empty string on success or nondestructibility, error message on failure.
  ''' Checks for the directory's existence and attempts to create it if it doesn't exist.
  ''' </summary>
  ''' <param name="strPath"></param>
  ''' <returns>Empty string on success, otherwise a failure error message</returns>
  ''' <remarks></remarks>
  Public Overloads Shared Function DirectoryEnsureExists(strPath As String) As String
    Dim strError As String = String.Empty
    ' Empty string if the folder already existed or was created, otherwise the message from
    ' DirectoryCreate.
    If Not System.IO.Directory.Exists(strPath) Then
      strError = DirectoryCreate(strPath)
      If strError <> String.Empty Then Return strError
    End If

    Return String.Empty

  End Function


  ''' <summary>
  ''' Recursively goes through the folder specified and gathers file info for
  ''' all files in that folder and all sub folders (if recursive).
  ''' </summary>
  ''' <param name="strPath"></param>
  ''' <param name="strPattern"></param>
  ''' <param name="boolRecursive"></param>
  ''' <param name="strError"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function DirectoryGetFileInfo(strPath As String,
                                              strPattern As String,
                                              boolRecursive As Boolean,
                                              ByRef strError As String) As List(Of System.IO.FileInfo)
    Dim listFileInfo As New List(Of System.IO.FileInfo)
    ' Nothing or an empty pattern matches every file.
    If strPattern Is Nothing OrElse strPattern = String.Empty Then
      strPattern = "*"
    End If
    If Not DirectoryExists(strPath) Then
      Return listFileInfo
    End If

    ' Pumps pending UI messages on each folder so a long scan does not freeze the form. Other UI
    ' events can run at this point.
    Application.DoEvents()

    Try
      Dim objDirInfo2 As New System.IO.DirectoryInfo(strPath)
      listFileInfo.AddRange(objDirInfo2.GetFiles(strPattern))
    Catch ex As Exception
      ' An error stops this folder's scan, and only files already gathered are returned.
      strError = ex.Message
      Return listFileInfo
    End Try

    ' Recursively open folders.
    If boolRecursive Then
      Dim astrSubDir As String() = DirectoryGetDirectories(strPath)
      ' A subfolder list that cannot be read returns only this folder's files.
      If astrSubDir Is Nothing Then Return listFileInfo
      For Each strSubDir As String In astrSubDir
        ' strError is shared across the whole recursion. The first error in any subfolder stops
        ' the remaining siblings, so callers should pass it in empty.
        listFileInfo.AddRange(DirectoryGetFileInfo(strSubDir, strPattern, boolRecursive, strError))
        If strError <> String.Empty Then Exit For
      Next strSubDir
    End If

    Return listFileInfo

  End Function

  ''' <summary>
  ''' Returns each folder's files, sorted by full path, followed by the files of its subfolders in
  ''' sorted order. A missing folder gives an empty list.
  ''' </summary>
  Public Shared Function DirectoryGetFilesRecursive(strPath As String, strPattern As String) As List(Of String)
    Dim listStrFilePaths As New List(Of String)

    Dim astrFilePaths As String() = DirectoryGetFiles_DEPRECATED(strPath, strPattern)
    If astrFilePaths IsNot Nothing Then
      listStrFilePaths.AddRange(astrFilePaths)
    End If

    Dim astrDirectories As String() = DirectoryGetDirectories(strPath)
    If astrDirectories IsNot Nothing Then
      For Each strDir As String In astrDirectories
        listStrFilePaths.AddRange(DirectoryGetFilesRecursive(strDir, strPattern))
      Next strDir
    End If

    Return listStrFilePaths
  End Function

  ''' <summary>
  ''' Reads the folder and returns an array containing the full path of each and every
  ''' file in the given directory.  Returns a zero-lengthed list if no files are found.
  '''
  ''' </summary>
  ''' <param name="strPath"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Obsolete("This returns 'nothing' as an array if no files found.  Use DirectoryGetFilesAsList instead, which returns an empty list.")>
  Public Overloads Shared Function DirectoryGetFiles(strPath As String) As String()
    Try
      ' Nothing is returned on any error, not only when files are missing; callers must check for
      ' Nothing.
      Dim astrFiles As String() = System.IO.Directory.GetFiles(strPath)
      System.Array.Sort(astrFiles)
      Return astrFiles
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Reads the folder and returns an List containing the full path of each and every
  ''' file in the given directory.  Returns a zero-lengthed array if no files are found.
  ''' </summary>
  ''' <param name="strPath">The parent path path of the files</param>
  ''' <param name="strPattern">The file pattern to match (Null or Empty string to match all)</param>
  ''' <param name="strError">ByRef optional string which, if passed in, will return an error
  ''' message in the event that the directory doesn't exist as well as other errors.</param>
  ''' <returns></returns>
  Public Overloads Shared Function DirectoryGetFilesAsList(
      strPath As String,
      Optional strPattern As String = "",
      Optional ByRef strError As String = "") As List(Of String)
    Dim listFilePaths As New List(Of String)
    Dim astrFilePaths As String() = Nothing
    Try
      ' strError is only ever set, never cleared, so callers should pass it in empty. A missing
      ' folder leaves it non-empty and returns an empty list.
      If Not DirectoryExists(strPath) Then
        strError = String.Format("Directory '{0}' does not exist", strPath)
        Return listFilePaths
      End If
      ' VB string comparison treats Nothing as equal to "", so a Nothing pattern also lists every
      ' file.
      If strPattern = String.Empty Then
        astrFilePaths = System.IO.Directory.GetFiles(strPath)
      Else
        astrFilePaths = System.IO.Directory.GetFiles(strPath, strPattern)
      End If
    Catch ex As Exception
      strError = ex.Message
    End Try
    ' On error the list is empty rather than Nothing.
    If astrFilePaths IsNot Nothing AndAlso astrFilePaths.Length > 0 Then
      System.Array.Sort(astrFilePaths)
      listFilePaths.AddRange(astrFilePaths)
    End If
    Return listFilePaths

  End Function

  ''' <summary>
  ''' Reads the folder and returns an array containing the full path of each and every
  ''' file in the given directory.  Returns a zero-lengthed array if no files are found.
  '''
  ''' Adds support for a pattern (optional) for files to return.  Example: All Word docs would be "*.doc".  
  ''' Returns "Nothing" if the directory doesn't exist.
  ''' </summary>
  ''' <param name="strPath"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overloads Shared Function DirectoryGetFiles(strPath As String, strPattern As String) As String()
    Return DirectoryGetFiles_DEPRECATED(strPath, strPattern)
  End Function

  Public Shared Function DirectoryGetFiles_DEPRECATED(strPath As String, strPattern As String) As String()
    ' Returns Nothing for a missing folder, an unreadable folder, or a Nothing pattern. Otherwise
    ' returns files sorted by full path.
    Try
      If Not DirectoryExists(strPath) Then
        Return Nothing
      End If
      Dim astrFiles As String() = System.IO.Directory.GetFiles(strPath, strPattern)
      System.Array.Sort(astrFiles)
      Return astrFiles
    Catch ex As Exception
      Return Nothing
    End Try
  End Function
  ''' <summary>
  ''' Returns an array of files in the directory specified paired with their lastwrite datetimes.
  ''' If boolSortByMostRecent, the Files and LastWriteTime arrays are both sorted by most recent first.
  ''' </summary>
  ''' <param name="strPath"></param>
  ''' <param name="boolSortByMostRecent"></param>
  ''' <param name="dtModifiedDates"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overloads Shared Function DirectoryGetFiles(strPath As String,
                                            strPattern As String,
                                            boolSortByMostRecent As Boolean,
                                            ByRef dtModifiedDates As DateTime()) As String()
    Dim astrFiles As String() = DirectoryGetFiles_DEPRECATED(strPath, strPattern)
    If astrFiles Is Nothing Then
      ' ReDim to -1 gives a zero-length array. dtModifiedDates is left as the caller passed it.
      ReDim astrFiles(-1)
      Return astrFiles
    End If
    ' dtModifiedDates(i) always belongs to astrFiles(i); both arrays must be reordered together.
    ReDim dtModifiedDates(astrFiles.Length - 1)
    For intCounter As Integer = 0 To astrFiles.Length - 1
      dtModifiedDates(intCounter) = System.IO.File.GetLastWriteTime(astrFiles(intCounter))
    Next
    If boolSortByMostRecent Then
      ' Sorts the files by their dates, oldest first. The two reversals below then put the newest
      ' first in both arrays.
      System.Array.Sort(dtModifiedDates, astrFiles)
      System.Array.Sort(dtModifiedDates)
      System.Array.Reverse(astrFiles)
      System.Array.Reverse(dtModifiedDates)
    End If
    Return astrFiles
  End Function

  ''' <summary>
  ''' Returns an array of files in the directory specified paired with their lastwrite datetimes.
  ''' If boolSortByMostRecent, the Files and LastWriteTime arrays are both sorted by most recent first.
  ''' dtExcludeIfBefore, if set, excludes files which are older than the specified date.  Set it
  ''' to Nothing to include them.
  ''' </summary>
  ''' <param name="strPath"></param>
  ''' <param name="boolSortByMostRecent"></param>
  ''' <param name="dtModifiedDates"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overloads Shared Function DirectoryGetFiles(strPath As String,
                                            strPattern As String,
                                            boolSortByMostRecent As Boolean,
                                            ByRef dtModifiedDates As DateTime(),
                                            dtExcludeIfBefore As DateTime,
                                            dtExcludeIfAfter As DateTime) As String()
    ' dtModifiedDates comes back parallel to the returned file array, and the filtering below
    ' keeps the two arrays aligned.
    Dim astrFiles As String() = DirectoryGetFiles(strPath,
                                                  strPattern,
                                                  boolSortByMostRecent,
                                                  dtModifiedDates)

    '' All files are included unless a filter excludes them.
    Dim boolInclude(astrFiles.Length - 1) As Boolean

    '' Build a parallel array of included files to keep count and then create the new filtered array.
    Dim intIncludeFileCount As Integer
    For intCounter As Integer = 0 To astrFiles.Length - 1 Step 1
      boolInclude(intCounter) = True

      '' Exclude if dtExcludeIfAfter is set and file is after that time.
      If dtExcludeIfAfter <> SwDate.EmptyDate Then
        If dtModifiedDates(intCounter) > dtExcludeIfAfter Then
          boolInclude(intCounter) = False
        End If
      End If
      If dtExcludeIfBefore <> SwDate.EmptyDate Then
        If dtModifiedDates(intCounter) < dtExcludeIfBefore Then
          boolInclude(intCounter) = False
        End If
      End If

      '' Increment the counter for the included files if the newest one should not be excluded.
      If boolInclude(intCounter) Then
        intIncludeFileCount += 1
      End If
    Next intCounter

    ' If nothing was excluded, the arrays are returned as they are. Example: 5 files with 2
    ' excluded gives two new arrays of length 3. If all are excluded, both arrays have length 0.
    If intIncludeFileCount <> astrFiles.Length Then
      Dim astrFilesFiltered(intIncludeFileCount - 1) As String
      Dim adtModifiedDatesFiltered(intIncludeFileCount - 1) As DateTime
      Dim intFilteredCounter As Integer
      For intCounter As Integer = 0 To astrFiles.Length - 1 Step 1
        If boolInclude(intCounter) Then
          astrFilesFiltered(intFilteredCounter) = astrFiles(intCounter)
          adtModifiedDatesFiltered(intFilteredCounter) = dtModifiedDates(intCounter)
          intFilteredCounter += 1
        End If
      Next
      ' dtModifiedDates is ByRef, so the caller receives the filtered dates in the same order as
      ' the files.
      astrFiles = astrFilesFiltered
      dtModifiedDates = adtModifiedDatesFiltered
    End If

    Return astrFiles
  End Function

  ''' <summary>
  ''' Reads the folder and returns an array containing the full path of each and every
  ''' directory inside of the given directory at the given level.  Zero or negative level
  ''' returns an empty string array.  1 returns the folders/directories in the directory specified.
  ''' 2 returns a list of subfolders, and 3 returns a list 2 folders deep.
  ''' </summary>
  ''' <param name="strPath">Starting path</param>
  ''' <param name="intLevel">Level of subfolders to get, 1 or greater.</param>
  ''' <returns></returns>
  Public Shared Function DirectoryGetDirectoriesAtLevel(strPath As String, intLevel As Integer) As List(Of String)
    Dim listDirectories As New List(Of String)

    ' Level 1 returns the folder's children and level 2 its grandchildren. Each extra level goes
    ' one folder deeper.
    If intLevel < 1 Then
      Return listDirectories
    End If

    Dim astrDirectories As String() = DirectoryGetDirectories(strPath)

    ' A missing or unreadable folder contributes nothing, so one bad branch only drops its own
    ' results.
    If astrDirectories Is Nothing Then Return listDirectories

    If intLevel = 1 Then
      listDirectories.AddRange(astrDirectories)
    Else
      ' Recursively go through folder and get files for 1 less deep.
      ' When we get to one, return the files.
      For Each strSubdirectory In astrDirectories
        listDirectories.AddRange(DirectoryGetDirectoriesAtLevel(strSubdirectory, intLevel - 1))
      Next strSubdirectory
    End If
    Return listDirectories
  End Function


  ''' <summary>
  ''' Reads the folder and returns an array containing the full path of each and every
  ''' directory inside of the given directory.  Returns a zero-lengthed array if no 
  ''' directories are found.
  ''' </summary>
  ''' <param name="strPath"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Overloads Shared Function DirectoryGetDirectories(strPath As String) As String()
    ' Returns Nothing for a missing or unreadable folder and a zero-length array when there are no
    ' subfolders. Callers must tell the two apart.
    Dim astrSubDirectoryPaths As String() = Nothing

    If Not DirectoryExists(strPath) Then
      Return astrSubDirectoryPaths
    End If

    Try
      astrSubDirectoryPaths = System.IO.Directory.GetDirectories(strPath)
      ' Sorted by full path, so recursive callers walk folders in a stable order.
      System.Array.Sort(astrSubDirectoryPaths)
      Return astrSubDirectoryPaths
    Catch ex As Exception
      Return astrSubDirectoryPaths

    End Try

  End Function

  ''' <summary>
  ''' Reads the folder and returns an array containing the full path of each and every
  ''' directory inside of the given directory.  Returns a zero-lengthed array if no 
  ''' directories are found.
  ''' Adds support for optional strPattern, which will add filtering such as "*123*"
  ''' </summary>
  ''' <param name="strPath">Directory to search</param>
  ''' <param name="strPattern">Pattern to match</param>
  ''' <returns>An array of strings with the full path of each subdirectory</returns>
  ''' <remarks></remarks>
  Public Overloads Shared Function DirectoryGetDirectories(strPath As String, strPattern As String) As String()
    Try
      If Not DirectoryExists(strPath) Then
        ' Nothing also results from a Nothing pattern, because GetDirectories throws and the
        ' exception is caught.
        Return Nothing
      End If
      Dim astrSubdirectoryPaths As String() = System.IO.Directory.GetDirectories(strPath, strPattern)
      System.Array.Sort(astrSubdirectoryPaths)
      Return astrSubdirectoryPaths
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Reads the folder and returns an List(of String) containing the full path of each and every
  ''' directory inside of the given directory.  Returns a zero-lengthed array if no 
  ''' directories are found.
  ''' Adds support for optional strPattern, which will add filtering such as "*123*"
  ''' </summary>
  ''' <param name="strPath">Directory to search</param>
  ''' <param name="strPattern">Pattern to match</param>
  ''' <returns>An array of strings with the full path of each subdirectory</returns>
  ''' <remarks></remarks>
  Public Shared Function DirectoryGetDirectoriesAsList(strPath As String, Optional strPattern As String = "") As List(Of String)
    Dim listDirectoryPaths As New List(Of String)

    Dim astrDirectoryPaths As String()
    ' A Nothing pattern also compares equal to "" here and lists every subfolder.
    If strPattern = String.Empty Then
      astrDirectoryPaths = DirectoryGetDirectories(strPath)
    Else
      astrDirectoryPaths = DirectoryGetDirectories(strPath, strPattern)
    End If

    ' Make sure not nothing, like if folder doesn't exist
    If astrDirectoryPaths IsNot Nothing Then
      listDirectoryPaths.AddRange(astrDirectoryPaths)
    End If

    Return listDirectoryPaths
  End Function

  ''' <summary>
  ''' For the given full directory path, returns any folder root
  ''' name.
  ''' </summary>
  ''' <param name="strPath"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function DirectoryGetFolderName(strPath As String) As String
    Try
      Dim objDirectoryInfo As New System.IO.DirectoryInfo(strPath)
      ' Name is the last path segment. Example: "C:\a\b" gives "b", while a root such as "C:\"
      ' gives the root itself.
      Return objDirectoryInfo.Name
    Catch ex As Exception
      Return String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Copies the contents of one folder to another, making that folder if it doesn't exist.
  ''' Returns error message on failure or empty string on success.  If boolRecurse,
  ''' copies sub folders, sub-subfolders, etc.
  ''' </summary>
  ''' <param name="strPathSource"></param>
  ''' <param name="strPathDest"></param>
  ''' <param name="boolRecurse"></param>
  ''' <param name="strFilePattern">Optional file pattern or specifier for which files to copy, such as "*.doc" or "*.*".</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function DirectoryCopy(
      strPathSource As String,
      strPathDest As String,
      Optional boolRecurse As Boolean = True,
      Optional strFilePattern As String = "",
      Optional listExcludeFileNames As List(Of String) = Nothing) As String

    Dim strError As String = String.Empty

    ' Check to make sure the destination path is not within the source path
    If SwFile.FileSpecWithTrailingSlash(strPathDest).ToLower.StartsWith(SwFile.FileSpecWithTrailingSlash(strPathSource).ToLower) Then
      Return "Cannot copy " & strPathSource & ": The destination folder is a subfolder of the source folder"
    End If

    ' Creates the destination directory if it doesn't exist.
    Try
      If Not System.IO.Directory.Exists(strPathDest) Then
        System.IO.Directory.CreateDirectory(strPathDest)
      End If
    Catch ex As Exception
      Return "Unable to create '" & strPathDest & "': " & ex.Message
    End Try

    Try

      '' Copy files

      Dim astrFiles As String()
      If strFilePattern = String.Empty Then
        astrFiles = System.IO.Directory.GetFiles(strPathSource)
      Else
        astrFiles = System.IO.Directory.GetFiles(strPathSource, strFilePattern)
      End If
      ' The pattern applies only to files. Subfolders are always traversed when boolRecurse is
      ' True.
      For Each strFileToCopy As String In astrFiles

        ' Exclusion compares file names only, ignoring case. It does not compare paths.
        If listExcludeFileNames IsNot Nothing AndAlso SwList.ContainsCaseInsensitive(listExcludeFileNames, SwFile.FileSpecFileName(strFileToCopy)) Then
          Continue For
        End If

        strError = SwFile.FileCopy(strFileToCopy, strPathDest & "\" & SwFile.FileSpecFileName(strFileToCopy), True)
        ' The first failure stops the copy; files already copied stay in the destination.
        If strError <> "" Then
          Return "Unable to copy file '" & strFileToCopy & "': " & strError
        End If
      Next strFileToCopy '' Copy each file to destination path.


      '' Recursively copy each folder.  This exceeds max path length if deeper than 248 characters: https://msdn.microsoft.com/en-us/library/cc230930.aspx
      If boolRecurse Then
        Dim astrDirectories As String() = System.IO.Directory.GetDirectories(strPathSource)
        For Each strFolderToCopy As String In astrDirectories
          ' A subfolder error is returned as it is, without the "Unable to copy file" wrapper
          ' added at this level.
          strError = DirectoryCopy(strFolderToCopy, strPathDest & "\" & SwFile.FileSpecFileName(strFolderToCopy), boolRecurse, strFilePattern, listExcludeFileNames)
          If strError <> "" Then
            Return strError
          End If
        Next
      End If

    Catch ex As Exception
      Return "Unable to copy directory: " & ex.Message
    End Try

    Return strError
  End Function

  ''' <summary>
  ''' Returns true if theDirectoryName contains only valid characters for a windows directory name
  ''' </summary>
  ''' <param name="strDirectoryName"></param>
  ''' <param name="strInvalidChars">A ByRef string containing found invalid characters if any</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function DirectoryNameIsValid(strDirectoryName As String, Optional ByRef strInvalidChars As String = "") As Boolean
    For Each strChar As String In strDirectoryName.ToCharArray()
      ' Checks only these eight characters; other characters pass. On failure strInvalidChars
      ' receives the whole set, not the offending character.
      If SwString.StrCharInSet(strChar, "/\*?""<>|") Then
        ' A Nothing name throws at ToCharArray before any check.
        strInvalidChars = "/\*?""<>|"
        Return False
      End If
    Next strChar
    Return True ' no validationerrors
  End Function

  ''' <summary>
  ''' Shows a folder selection dialog, starting with strStartDir as the currently selected folder.
  ''' On finish, returns the folder chosen (str).
  ''' </summary>
  ''' <param name="frmOwner"></param>
  ''' <param name="strTitle"></param>
  ''' <param name="strStartDir"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function DirectorySelectionDialog(frmOwner As System.Windows.Forms.Form, strTitle As String, strStartDir As String) As String
    Try
      Dim objDialog As New FolderBrowserDialog()
      objDialog.SelectedPath = strStartDir
      objDialog.Description = strTitle

      ' An empty string means either Cancel or an exception, so callers cannot tell the two apart.
      ' Any other result returns the selected path.
      If objDialog.ShowDialog(frmOwner) = DialogResult.Cancel Then
        Return String.Empty
      End If

      Return objDialog.SelectedPath
    Catch ex As Exception
      Return String.Empty
    End Try
  End Function

  Public Shared Function DirectoryGetMostRecentLastWriteTime(strPath As String, boolRecurse As Boolean) As DateTime
    ' Compares only folder timestamps. Files inside the folders are never read.
    Dim dtMostRecent As DateTime = SwFile.FileGetLastWriteTime(strPath)
    If boolRecurse Then
      Dim astrSubDirs As String() = DirectoryGetDirectories(strPath)
      If astrSubDirs IsNot Nothing Then
        For Each strSubDir As String In astrSubDirs
          ' Each level keeps the later of its own time and its subtree's time.
          dtMostRecent = SwDate.Max(dtMostRecent, DirectoryGetMostRecentLastWriteTime(strSubDir, boolRecurse))
        Next strSubDir
      End If
    End If
    Return dtMostRecent
  End Function

  ''' <summary>
  ''' Returns the total file size in bytes of all files contained within the given directory.
  ''' </summary>
  ''' <param name="strPath"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function DirectoryGetTotalFileSize(strPath As String, Optional boolRecurse As Boolean = True, Optional ByRef strError As String = "") As Long
    ' Paths of 248 characters or more return 0 without being read, to stay within the .NET
    ' Framework directory path limit.
    If strPath.Length >= 248 Then
      Return 0
    End If
    Dim lngSize As Long = 0
    Dim objDir As System.IO.DirectoryInfo
    Dim aobjFiles As System.IO.FileInfo()
    Try
      objDir = New System.IO.DirectoryInfo(strPath)
    Catch ex As Exception
      strError = ex.Message
      Return 0
    End Try

    Try
      aobjFiles = objDir.GetFiles()
    Catch ex As Exception
      strError = ex.Message
      Return 0
    End Try

    For Each objFile As System.IO.FileInfo In aobjFiles
      Try
        lngSize += objFile.Length
      Catch ex As Exception
        ' A file whose length cannot be read stops the count. Only the size summed so far is
        ' returned, and subfolders are skipped.
        Return lngSize
      End Try
    Next objFile

    If boolRecurse Then
      Try
        For Each objSubdir As System.IO.DirectoryInfo In objDir.GetDirectories()
          ' A failure while listing subfolders keeps the size summed up to that point.
          lngSize += DirectoryGetTotalFileSize(objSubdir.FullName)
        Next objSubdir
      Catch ex As Exception

      End Try
    End If

    Return lngSize
  End Function

  ''' <summary>
  ''' Opens the given folder in Windows Explorer.
  ''' </summary>
  ''' <param name="strPath"></param>
  Public Shared Sub OpenFolderInWindowsExplorer(strPath As String)
    ' Creates the folder first so Explorer opens it rather than a default location.
    SwDirectory.DirectoryEnsureExists(strPath)
    Try
      ' "/root" makes Explorer treat the folder as the top of the view. The quotes keep paths with
      ' spaces as one argument.
      Dim objProcessInfo As New ProcessStartInfo("explorer", "/root,""" & strPath & """")
      ' Mono has no Explorer: there "\" becomes "/" and xdg-open gets the folder.
      If System.IO.Path.DirectorySeparatorChar = "/"c Then objProcessInfo = New ProcessStartInfo("xdg-open", """" & strPath.Replace("\", "/") & """")
      Process.Start(objProcessInfo)
    Catch ex As Exception
      System.Windows.Forms.MessageBox.Show("Unable to open folder: " & ex.Message, "Unable to Open Folder", System.Windows.Forms.MessageBoxButtons.OK)
    End Try
  End Sub

  ''' <summary>
  ''' Returns a currently unique folder name in the given folder path.
  ''' Checks the first 10000 possible values.
  ''' If strFolderPath folder already exists, tries folders in the strNumericSuffixFormat, like "{Desired Name} (1)", "{Desired Name} (2)".
  ''' 
  '''</summary>
  ''' <param name="strFolderPath">The path to the desired folder</param>
  ''' <param name="strDesiredFolderName">The desired folder name</param>
  ''' <param name="strNumericSuffixFormat">The numeric format of the folder to add if the name is already used.  Make sure to include
  ''' a space between the desired folder name and the number, as it overrides "Windows Settings" value for folder naming.</param>
  ''' <returns>A unique folder name, not incrementing further than 10000.  If no unique folder name is found within that range,
  ''' returns a datetime stamped name ending in ".".  The folder returned is not guaranteed to be created.</returns>
  Public Shared Function GetUniqueFolderName(strFolderPath As String, strDesiredFolderName As String,
                                             Optional strNumericSuffixFormat As String = " (0)") As String
    ' The trailing slash lets plain concatenation build the full path to test.
    strFolderPath = SwFile.FileSpecWithTrailingSlash(strFolderPath)
    If Not SwDirectory.DirectoryExists(strFolderPath & strDesiredFolderName) Then
      Return strDesiredFolderName
    End If
    For intCounter As Integer = 1 To 10000
      ' A custom numeric format copies non-digit characters literally. Example: counter 3 with "
      ' (0)" gives "Report (3)".
      Dim strTestFolder As String = strDesiredFolderName & intCounter.ToString(strNumericSuffixFormat)
      If Not SwDirectory.DirectoryExists(strFolderPath & strTestFolder) Then
        ' Returns only the folder name, not the full path. Another process may create the same
        ' name before the caller does.
        Return strTestFolder
      End If
    Next
    ' Reached only when every suffix from 1 to 10000 is taken. The stamp is to the second.
    Return strDesiredFolderName & " " & Now.ToString("yyyy-MM-dd-HH-mm-ss") & "."
  End Function

  ''' <summary>
  ''' Goes through the given folder path recursively and deletes any empty sub-folders recursively.
  ''' Does not delete the folder itself.
  ''' </summary>
  ''' <param name="strFolderPath"></param>
  Public Shared Sub CleanUpEmptyFolders(strFolderPath As String)

    If Not DirectoryExists(strFolderPath) Then
      '' Already deleted
      Return
    End If

    '' Clean up subdirectories first, to avoid sub dirs with subdirs only that are themselves empty
    Dim listSubdirs As List(Of String) = DirectoryGetDirectoriesAsList(strFolderPath)
    ' Children are cleaned first so a folder that held only empty folders is itself empty when
    ' checked below.
    For Each strSubdir As String In listSubdirs
      CleanUpEmptyFolders(strSubdir)

      '' Delete if there are no files or directories
      If DirectoryGetFilesAsList(strSubdir).Count > 0 Then
        '' This dir has a file; don't delete it.
        Continue For
      End If

      ' Deletion is non-recursive, so a folder that gained content meanwhile fails to delete instead
      ' of being wiped.
      If DirectoryGetDirectoriesAsList(strSubdir).Count = 0 Then
        '' IF we get here, there are no files or subdirs in this folder.  Delete it.
        DirectoryDelete(strSubdir, False)
      End If
    Next strSubdir

  End Sub

End Class
End Namespace
