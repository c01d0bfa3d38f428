Namespace Aldenor.IO
''' <summary>
''' Wraps a VB Collection, so indexes start at 1 and keys ignore case.
''' </summary>
Public Class SwFileInfoCollection : Implements IEnumerable


  '' Local collection object
  Private mcoll As Collection

  Public Sub New()
    MyBase.New
    mcoll = New Collection
  End Sub

  Public ReadOnly Property Count As Integer
    Get
      Return mcoll.Count()
    End Get
  End Property

  ''' <summary>
  ''' Empty string on success, otherwise a message.
  ''' </summary>
  Public Function Add(objItem As SwFileInfo) As String
    Dim strMsg As String = String.Empty
    If objItem Is Nothing Then
      Return "Item cannot be null"
    End If
    Try
      mcoll.Add(objItem)
    Catch ex As Exception
      strMsg = ex.Message
    End Try
    Return strMsg
  End Function

  Public Function Add(objItem As SwFileInfo, strKey As String) As String
    Dim strMsg As String = String.Empty
    If objItem Is Nothing Then
      Return "Item cannot be null"
    End If
    Try
      ' A duplicate key throws inside Collection.Add; the exception message is returned and
      ' nothing is added.
      mcoll.Add(objItem, strKey)
    Catch ex As Exception
      strMsg = ex.Message
    End Try
    Return strMsg
  End Function

  ''' <summary>
  ''' Matches by reference, not by file name. Only the first occurrence is removed.
  ''' </summary>
  Public Function Remove(objItem As SwFileInfo) As Boolean
    Dim intCount As Integer = mcoll.Count
    For intCounter As Integer = 1 To intCount Step 1
      If CType(mcoll.Item(intCounter), SwFileInfo) Is objItem Then
        mcoll.Remove(intCounter)
        Return True
      End If
    Next
    Return False
  End Function

  Public Function Remove(strKey As String) As Boolean
    Try
      mcoll.Remove(strKey)
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

  Default Public ReadOnly Property Item(intIndex As Integer) As SwFileInfo
    Get
      ' Indexes are 1-based; 0 or anything above Count returns Nothing instead of throwing.
      If intIndex <= 0 Or intIndex > mcoll.Count Then
        Return Nothing
      End If
      Return CType(mcoll.Item(intIndex), SwFileInfo)
    End Get
  End Property

  Default Public ReadOnly Property Item(strKey As String) As SwFileInfo
    Get
      Try
        ' A missing key returns Nothing instead of throwing.
        Return CType(mcoll.Item(strKey), SwFileInfo)
      Catch ex As Exception
        Return Nothing
      End Try
    End Get
  End Property

  Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
    Return mcoll.GetEnumerator()
  End Function

  Public Function ToStringCsvArray() As String()
    Dim astrCsvLines(Me.Count - 1) As String
    For intCounter As Integer = 0 To Me.Count - 1 Step 1
      ' The array is 0-based while the collection is 1-based, hence the +1.
      astrCsvLines(intCounter) = Me.Item(intCounter + 1).ToStringCsv()
    Next
    Return astrCsvLines

  End Function

  ''' <summary>
  ''' Sorts by date, optionally descending from most recent.  
  ''' </summary>
  ''' <param name="boolDescending">True to sort descending (most recent first), 
  ''' otherwise sort ascending (most recent last).</param>
  ''' <returns>A sorted collection.</returns>
  Public Function SortByDate(boolDescending As Boolean) As SwFileInfoCollection
    ' Returns a new collection and leaves this one unchanged. Keys from the original items are not
    ' carried over.
    Dim objFileInfos(Count - 1) As SwFileInfo
    Dim adteLastModifiedDate(Count - 1) As DateTime
    For intCounter As Integer = 1 To Count Step 1
      objFileInfos(intCounter - 1) = Me.Item(intCounter)
      adteLastModifiedDate(intCounter - 1) = Me.Item(intCounter).LastModifiedDate
    Next
    ' Sort the fileinfo array by increasing date
    System.Array.Sort(adteLastModifiedDate, objFileInfos)
    If boolDescending Then
      System.Array.Reverse(objFileInfos)
    End If
    Dim objCollFileInfosSorted As New SwFileInfoCollection
    For Each objFileInfo As SwFileInfo In objFileInfos
      objCollFileInfosSorted.Add(objFileInfo)
    Next objFileInfo
    Return objCollFileInfosSorted
  End Function

  ''' <summary>
  ''' Filters and sorts the FileInfoCollection most recent first given the andFilter options.
  ''' </summary>
  ''' <param name="strPattern">A pattern to match, or Nothing or empty string to show all files.</param>
  ''' <param name="dtExcludeIfBefore">If set, don't include files older than this datetime</param>
  ''' <param name="dtExcludeIfAfter">If set, don't include files which are newer than this datetime.</param>
  ''' <param name="boolIncludeDirectories">If false, folders are excluded; if True, folders are included if they match the other filters.</param>
  ''' <returns></returns>
  Public Function SortAndFilterArray(strPattern As String,
                                     dtExcludeIfBefore As DateTime,
                                     dtExcludeIfAfter As DateTime,
                                     boolIncludeDirectories As Boolean) As SwFileInfoCollection
    ' Sorting first means the filtered result is newest first.
    Dim objCollOrgSorted As SwFileInfoCollection = Me.SortByDate(True)

    Dim objFileInfo As SwFileInfo

    ' Populate the filter parallel array to exclude stuff that doesn't match the filter.
    ' Keep a running total so we can create a new optimal array to return.
    ' No files match at first:
    Dim boolMatches(Count()) As Boolean
    ' But then find out which ones do.
    Dim intFilterMatchCount As Integer
    For intCount As Integer = 1 To Count Step 1
      objFileInfo = objCollOrgSorted(intCount)

      ' Presume file will match the filter.
      boolMatches(intCount) = True

      ' Filter out files we don't want to view.
      If Not boolIncludeDirectories Then
        If objFileInfo.IsDirectory Then
          boolMatches(intCount) = False
        End If
      End If
      ' Nothing compares equal to "" in VB, so a Nothing pattern also keeps every entry.
      If strPattern <> "" Then
        If Not SwFile.FileSpecMatchesPattern(objFileInfo.FileName, strPattern) Then
          boolMatches(intCount) = False
        End If
      End If
      ' EmptyDate turns off each bound. Both bounds are inclusive.
      If dtExcludeIfAfter <> SwDate.EmptyDate Then
        If objFileInfo.LastModifiedDate > dtExcludeIfAfter Then
          boolMatches(intCount) = False
        End If
      End If
      If dtExcludeIfBefore <> SwDate.EmptyDate Then
        If objFileInfo.LastModifiedDate < dtExcludeIfBefore Then
          boolMatches(intCount) = False
        End If
      End If

      ' Record the number of files that matched.  To be fastest we will rebuild the array
      ' so it contains only those files that matched.
      If boolMatches(intCount) Then
        intFilterMatchCount += 1
      End If
    Next

    ' Rebuild the array to only those files (and directories if permitted) that match the
    ' filter and fall between any dates specified, most recent in the first index.
    Dim objCollFilteredSortedArray As New SwFileInfoCollection
    For intCount As Integer = 1 To Count Step 1
      If boolMatches(intCount) Then
        ' Added without keys, so the result cannot be looked up by key.
        objCollFilteredSortedArray.Add(objCollOrgSorted(intCount))
      End If
    Next intCount
    Return objCollFilteredSortedArray

  End Function

  Public Function FindByFileName(strFileName As String) As SwFileInfo
    For Each objFileInfo As SwFileInfo In Me
      ' Comparison ignores case, and the first match in enumeration order wins.
      If objFileInfo.FileName.ToLower = strFileName.ToLower Then
        Return objFileInfo
      End If
    Next objFileInfo
    Return Nothing
  End Function

End Class
End Namespace
