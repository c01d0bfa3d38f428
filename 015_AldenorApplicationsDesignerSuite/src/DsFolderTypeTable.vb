' Keeps the folder-type table in a lookup keyed by strCode and answers per-code questions about
' descriptions, file filters, search flags and icons, with a fixed fallback when a code is not
' found. Each row names four icon files. The constructor loads them into an ImageList in row order
' and adds each distinct file name once, so a name's position in malImageFileNames is its image
' index. UpdateFolderTypeInfo and AddFolderType change the in-memory rows and, when a project
' connection was given, write the same values to tblFolderTypes and tblFolderTypesFilters. Icon
' paths are passed as arrays using slots 1 to 4 in FolderImageType order.
Imports System.Windows.Forms
Imports System.Data
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.IO

Public Class DsFolderTypeTable

    ''' <summary>
    ''' Lookup over the rows by strCode; AddFolderType rebuilds it so that new codes can be found.
    ''' </summary>
    Private mltFolderTypes As SwLookupTable
    ''' <summary>
    ''' Distinct icon field values in the order their bitmaps were added to the ImageList;
    ''' GetImageIndex reads positions from it.
    ''' </summary>
    Private malImageFileNames As ArrayList
    ''' <summary>
    ''' Optional; when Nothing, edits stay in memory only.
    ''' </summary>
    Private mswConnProject As SwDbConnection

    Public Sub New(ByVal dtFolderTypes As DataTable, ByVal imlImageList As ImageList, Optional ByVal swConnProject As SwDbConnection = Nothing)
        MyBase.New()
        mltFolderTypes = New SwLookupTable(dtFolderTypes)
        ' Icons are indexed only when an ImageList is given, and GetImageIndex depends on this
        ' step having run.
        If imlImageList IsNot Nothing Then IndexImageFileNames(imlImageList)
        mswConnProject = swConnProject
    End Sub

    Public ReadOnly Property dtFolderTypes() As DataTable
        Get
            Return mltFolderTypes.DataTable
        End Get
    End Property

    Public ReadOnly Property ltFolderTypes() As SwLookupTable
        Get
            Return mltFolderTypes
        End Get
    End Property

    Private Sub IndexImageFileNames(ByVal imlImageList As ImageList)

        ' Clearing first makes image positions start at zero, matching the list of names built
        ' next.
        imlImageList.Images.Clear()
        malImageFileNames = New ArrayList()

        ' Each row is read in the order normal, faded, selected, selected-faded, so four distinct
        ' icons in the first row take indexes 0 to 3.
        For Each drFolderType As DataRow In mltFolderTypes.DataTable.Rows
            AddImageToIndex(drFolderType, "strIconFile", imlImageList)
            AddImageToIndex(drFolderType, "strFadedIconFile", imlImageList)
            AddImageToIndex(drFolderType, "strSelectedIconFile", imlImageList)
            AddImageToIndex(drFolderType, "strSelectedFadedIconFile", imlImageList)
        Next

    End Sub

    Private Sub AddImageToIndex(ByVal drFolderType As DataRow, ByVal strFieldName As String, ByVal imlImageList As ImageList)

        Dim strFileName As String
        strFileName = SwDataRow.GetStringValue(drFolderType, strFieldName, "", "")

        Dim strFullFileName As String = strFileName

        ' A leading backslash marks a name relative to the program folder; the backslash is
        ' stripped and the name is searched for through SwFile.PathListFindFile. Other names are
        ' used as they stand.
        If strFullFileName.StartsWith("\") Then
            strFullFileName = Mid(strFullFileName, 2)
            strFullFileName = SwFile.PathListFindFile(strFullFileName, SwFile.ApplicationPath(2), False)
        End If

        ' An empty field, or a relative name that was not found, falls back to ClosedFolder.bmp
        ' under Pictures.
        If strFullFileName = "" Then
            strFullFileName = SwFile.ApplicationPath(2) & "\Pictures\ClosedFolder.bmp"
        End If

        ' Uniqueness is judged on the raw field value, not the resolved path, so rows naming the
        ' same icon share one image. A bitmap is added only when the name is new, which keeps name
        ' positions and image positions in step.
        If SwArrayList.AddUnique(malImageFileNames, strFileName, -1) Then
            If imlImageList IsNot Nothing Then
                Try
                    ' Backslashes are converted to the platform's separator before the bitmap is
                    ' loaded.
                    imlImageList.Images.Add(New System.Drawing.Bitmap(strFullFileName.Replace("\"c, System.IO.Path.DirectorySeparatorChar)))
                Catch ex As Exception
                    System.Diagnostics.Debugger.Break()
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' The values 1 to 4 double as slot numbers in the icon path arrays used by
    ''' GetIconRelativePaths, UpdateFolderTypeInfo and AddFolderType.
    ''' </summary>
    Public Enum FolderImageType
        Normal = 1
        Faded
        Selected
        SelectedFaded
    End Enum

    ''' <summary>
    ''' Any value outside the enum yields an empty column name.
    ''' </summary>
    Private Function FolderImageTypeToFieldName(ByVal intFolderImageType As DsFolderTypeTable.FolderImageType) As String

        Select Case intFolderImageType
            Case FolderImageType.Normal
                Return "strIconFile"
            Case FolderImageType.Faded
                Return "strFadedIconFile"
            Case FolderImageType.Selected
                Return "strSelectedIconFile"
            Case FolderImageType.SelectedFaded
                Return "strSelectedFadedIconFile"
            Case Else
                Return String.Empty
        End Select

    End Function

    ''' <summary>
    ''' The left join keeps folder types that have no filter row, with strFilter null for them; a
    ''' code with several filter rows would appear once per filter row.
    ''' </summary>
    Public Shared Function qryLoadTableFromProfile() As String
        Return "SELECT tblFolderTypes.*, tblFolderTypesFilters.strFilter FROM tblFolderTypes LEFT JOIN tblFolderTypesFilters ON tblFolderTypes.strCode = tblFolderTypesFilters.strCode"
    End Function

    ''' <summary>
    ''' Resolves the column for the image type, then defers to the column-name overload.
    ''' </summary>
    Public Function GetImageIndex(ByVal strFolderCode As String, ByVal intFolderImageType As FolderImageType) As Integer
        Return GetImageIndex(strFolderCode, FolderImageTypeToFieldName(intFolderImageType))
    End Function

    ''' <summary>
    ''' Returns -1 when the code is not found, the icon field is empty or the name is not in the
    ''' index; otherwise it returns the name's position, which is its ImageList index. For example,
    ''' if row A lists "\a.bmp" for all four icons, only one image is added, and every image type
    ''' for A returns 0.
    ''' </summary>
    Public Function GetImageIndex(ByVal strFolderCode As String, ByVal strFieldName As String) As Integer

        Dim strError As String = String.Empty
        Dim drFolderType As DataRow = mltFolderTypes.FindRow("strCode", strFolderCode, strError)

        If drFolderType Is Nothing Then Return -1

        Dim strFileName As String = SwDataRow.GetStringValue(drFolderType, strFieldName, "", "")
        If strFileName = "" Then Return -1

        Return malImageFileNames.IndexOf(strFileName)

    End Function

    Public Function GetDataRow(ByVal strFolderCode As String) As DataRow

        Dim strError As String = String.Empty
        Return mltFolderTypes.FindRow("strCode", strFolderCode, strError)

    End Function

    ''' <summary>
    ''' A missing code and an empty filter both give "*.*", so callers always receive a usable
    ''' pattern.
    ''' </summary>
    Public Function GetFileNameFilter(ByVal strFolderCode As String) As String

        Dim strError As String = String.Empty
        Dim drFolderType As DataRow = mltFolderTypes.FindRow("strCode", strFolderCode, strError)

        If drFolderType Is Nothing Then Return "*.*"

        Dim strFilter As String = SwDataRow.GetStringValue(drFolderType, "strFilter", "", "")
        If strFilter = "" Then Return "*.*"

        Return strFilter

    End Function

    ''' <summary>
    ''' A missing code and an empty description both give "(No Description)".
    ''' </summary>
    Public Function GetFolderDescription(ByVal strFolderCode As String) As String

        Dim strError As String = String.Empty
        Dim drFolderType As DataRow = mltFolderTypes.FindRow("strCode", strFolderCode, strError)

        If drFolderType Is Nothing Then Return "(No Description)"

        Dim strDescription As String = SwDataRow.GetStringValue(drFolderType, "strDescription", "", "")
        If strDescription = "" Then Return "(No Description)"

        Return strDescription

    End Function

    ''' <summary>
    ''' A code that is not found counts as not a search directory.
    ''' </summary>
    Public Function GetIsSearchDirectory(ByVal strFolderCode As String) As Boolean

        Dim strError As String = String.Empty
        Dim drFolderType As DataRow = mltFolderTypes.FindRow("strCode", strFolderCode, strError)

        If drFolderType Is Nothing Then Return False

        Return SwDataRow.GetBooleanValue(drFolderType, "fSearch")

    End Function

    ''' <summary>
    ''' Returns a six-slot array whose slots 1 to 4 hold the icon fields in FolderImageType order.
    ''' Slots 0 and 5 stay Nothing, and all slots stay Nothing when the code is not found. The loop
    ''' passes its integer index where a FolderImageType is expected.
    ''' </summary>
    Public Function GetIconRelativePaths(ByVal strFolderCode As String) As String()

        Dim strError As String = String.Empty
        Dim drFolderType As DataRow = mltFolderTypes.FindRow("strCode", strFolderCode, strError)
        Dim arrstrFolderImagePaths(5) As String

        If drFolderType Is Nothing Then Return arrstrFolderImagePaths

        For intIndex As Integer = 1 To 4
            arrstrFolderImagePaths(intIndex) = SwDataRow.GetStringValue(drFolderType, FolderImageTypeToFieldName(intIndex), "", "")
        Next

        Return arrstrFolderImagePaths

    End Function


    ''' <summary>
    ''' Expects strIconFileRelativePaths in the layout GetIconRelativePaths returns, with slots 1 to
    ''' 4 filled. A code that is not found returns at once with nothing changed. Otherwise the row
    ''' is updated in memory first and then in the database when a connection is held. Every path
    ''' returns String.Empty.
    ''' </summary>
    Public Function UpdateFolderTypeInfo(ByVal strFolderCode As String, ByVal strDescription As String, ByVal strFilter As String, ByVal strIconFileRelativePaths() As String, ByVal boolIsSearchDirectory As Boolean) As String

        Dim strError As String = String.Empty
        Dim drFolderType As DataRow = mltFolderTypes.FindRow("strCode", strFolderCode, strError)
        Dim boolWasOpen As Boolean
        If drFolderType Is Nothing Then Return String.Empty

        drFolderType("strDescription") = strDescription
        drFolderType("strFilter") = strFilter
        drFolderType("fSearch") = boolIsSearchDirectory
        For intIndex As Integer = 1 To 4
            drFolderType(FolderImageTypeToFieldName(intIndex)) = strIconFileRelativePaths(intIndex)
        Next

        ' Open reports through boolWasOpen whether the connection was already open, and Close is
        ' given that flag back so the connection's earlier state is kept.
        If mswConnProject IsNot Nothing Then
            Dim swcmdProject As SwDbCommand = mswConnProject.Open(boolWasOpen, strError)
            If swcmdProject IsNot Nothing Then
                Dim strSql As String
                ' Slot numbers follow FolderImageType (1 normal, 2 faded, 3 selected, 4
                ' selected-faded), so the columns here are not listed in slot order.
                strSql =
                    "UPDATE tblFolderTypes SET " &
                    "strDescription = " & SwString.StrSqlParam(strDescription, False) &
                    "fSearch = " & SwString.StrSqlParam(boolIsSearchDirectory, False, True) &
                    "strIconFile = " & SwString.StrSqlParam(strIconFileRelativePaths(1), False) &
                    "strSelectedIconFile = " & SwString.StrSqlParam(strIconFileRelativePaths(3), False) &
                    "strFadedIconFile = " & SwString.StrSqlParam(strIconFileRelativePaths(2), False) &
                    "strSelectedFadedIconFile = " & SwString.StrSqlParam(strIconFileRelativePaths(4), True) &
                    "WHERE strCode = " & SwString.StrSql(strFolderCode)
                swcmdProject.ExecuteNonQuery(strSql, strError)
                ' Filters live in a separate table keyed by strCode. When no filter row exists for
                ' the code, this update changes no rows, and the row is inserted as AddFolderType does.
                strSql = "UPDATE tblFolderTypesFilters SET strFilter = " & SwString.StrSqlParam(strFilter, True) & _
                    "WHERE strCode = " & SwString.StrSql(strFolderCode)
                ' The insert runs only when the update matched no row and reported no error, so an
                ' existing filter row is not duplicated.
                If swcmdProject.ExecuteNonQuery(strSql, strError) = 0 AndAlso strError = String.Empty Then
                    ' The values are bound as parameters for the insert and cleared right after,
                    ' so they do not stay on the command.
                    swcmdProject.SetParameters({strFolderCode, strFilter})
                    swcmdProject.ExecuteNonQuery("INSERT INTO tblFolderTypesFilters (strCode, strFilter) VALUES (?, ?)", strError)
                    swcmdProject.SetParameters({})
                End If
            End If
            mswConnProject.Close(boolWasOpen)
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Adds the row to the table before filling its fields and makes no check for an existing
    ''' strCode. The icon index is not extended, so GetImageIndex returns -1 for icon names not seen
    ''' when the table was built. References taken earlier from ltFolderTypes keep the replaced
    ''' lookup. The result is the strError left by the database statements, which is empty when no
    ''' connection is held.
    ''' </summary>
    Public Function AddFolderType(ByVal strFolderCode As String, ByVal strDescription As String, ByVal strFilter As String, ByVal strIconFileRelativePaths() As String, ByVal boolIsSearchDirectory As Boolean) As String

        Dim strError As String = String.Empty
        Dim drFolderType As DataRow = mltFolderTypes.DataTable.NewRow()
        mltFolderTypes.DataTable.Rows.Add(drFolderType)
        drFolderType("strCode") = strFolderCode
        drFolderType("strDescription") = strDescription
        drFolderType("strFilter") = strFilter
        drFolderType("fSearch") = boolIsSearchDirectory
        Dim boolWasOpen As Boolean
        For intIndex As Integer = 1 To 4
            drFolderType(FolderImageTypeToFieldName(intIndex)) = strIconFileRelativePaths(intIndex)
        Next

        'Hack - SwLookupTable caches a list of primary keys so it needs to reconstruct its indices
        mltFolderTypes = New SwLookupTable(ltFolderTypes.DataTable)

        If mswConnProject IsNot Nothing Then
            Dim swcmdProject As SwDbCommand = mswConnProject.Open(boolWasOpen, strError)
            If swcmdProject IsNot Nothing Then
                Dim strSql As String
                strSql =
                    "INSERT INTO tblFolderTypes " &
                    "(strCode, strDescription, fSearch, strIconFile, strSelectedIconFile, strFadedIconFile, strSelectedFadedIconFile ) " &
                    "VALUES (" &
                    SwString.StrSqlParam(strFolderCode, False) &
                    SwString.StrSqlParam(strDescription, False) &
                    SwString.StrSqlParam(boolIsSearchDirectory, False, True) &
                    SwString.StrSqlParam(strIconFileRelativePaths(1), False) &
                    SwString.StrSqlParam(strIconFileRelativePaths(3), False) &
                    SwString.StrSqlParam(strIconFileRelativePaths(2), False) &
                    SwString.StrSqlParam(strIconFileRelativePaths(4), True) &
                    ")"
                swcmdProject.ExecuteNonQuery(strSql, strError)
                ' The filter goes into its own table keyed by the same code, the table that
                ' qryLoadTableFromProfile joins back in on load.
                strSql =
                    "INSERT INTO tblFolderTypesFilters " &
                    "(strCode, strFilter) " &
                    "VALUES (" &
                    SwString.StrSqlParam(strFolderCode, False) &
                    SwString.StrSqlParam(strFilter, True) &
                    ")"
                swcmdProject.ExecuteNonQuery(strSql, strError)
            End If
            mswConnProject.Close(boolWasOpen)
        End If

        Return strError

    End Function

End Class
