' Keeps shared lookup data for parts: a category list, a labor code list and a labor code mapping
' table. LoadCategoriesAndLaborCodes fills them from the parts database and a labor code
' spreadsheet. GetLaborFactorsFromCategoryClass and GetLaborFactorsFromPartNumber then resolve a
' category and climb its parents until one has labor factors, and give the part a clone of that
' set. Because the category list starts empty, these lookups rely on the load having run first.
' The class also builds a DsGlobals settings object from an ini file and uses it to start a part
' search dialog.
Imports Aldenor.Data
Imports Aldenor.Applications.DesignerSuite
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Qt.Node.Parts


Public Class VeltaLiaDsPartsDbInterface
    ''' <summary>
    ''' Set to true at Done even when a step failed. A failed load is therefore never retried, and
    ''' later calls return an empty string instead of the earlier error.
    ''' </summary>
    Private Shared mvarCategoriesInitialized As Boolean = False
    Private Shared mvarCategoryClasses As New VeltaLiaDsPartsCategoryList
    Private Shared mvarLaborCodes As New VeltaLiaLaborCodeList
    ''' <summary>
    ''' Replaced by a new table only when the map worksheet loads; otherwise it stays the empty
    ''' default.
    ''' </summary>
    Private Shared mvarSoccLaborCodeMapTable As New SwLookupTable

    ''' <summary>
    ''' The setters replace the shared instance for every caller, not just one.
    ''' </summary>
    Public Shared Property CategoryList() As VeltaLiaDsPartsCategoryList
        Get
            Return mvarCategoryClasses
        End Get
        Set(ByVal value As VeltaLiaDsPartsCategoryList)
            mvarCategoryClasses = value
        End Set
    End Property
    Public Shared Property LaborCodes() As VeltaLiaLaborCodeList
        Get
            Return mvarLaborCodes
        End Get
        Set(ByVal value As VeltaLiaLaborCodeList)
            mvarLaborCodes = value
        End Set
    End Property
    Public Shared Property SoccLaborCodeMapTable() As SwLookupTable
        Get
            Return mvarSoccLaborCodeMapTable
        End Get
        Set(ByVal value As SwLookupTable)
            mvarSoccLaborCodeMapTable = value
        End Set
    End Property
    ''' <summary>
    ''' The find control is initialized before the modal dialog opens. Any initialization error is
    ''' shown only after the dialog has closed and been disposed.
    ''' </summary>
    Public Shared Sub ShowPartFindAny()
        Dim gblDs As DsGlobals
        Dim FormFind As VeltaLiaFormDsPartFind
        Dim strError As String = String.Empty

        gblDs = GetDsGlobals()
        FormFind = New VeltaLiaFormDsPartFind

        strError = FormFind.UctDsPartFindAny.Initialize(gblDs)
        FormFind.ShowDialog()
        FormFind.Dispose()
        If strError <> String.Empty Then MessageBox.Show(strError)
    End Sub
    ''' <summary>
    ''' The install path comes from the InstallPath entry in the "application" section of the ini
    ''' file in the Windows directory, falling back to ApplicationPath(2). The parts database path
    ''' comes from the current globals, and the part properties database sits under the
    ''' application's Resources folder.
    ''' </summary>
    Public Shared Function GetDsGlobals() As DsGlobals
        Dim strError As String = String.Empty
        Dim ds As New DsGlobals(False)
        Dim strPath As String
        Dim strIniFileName As String

        strIniFileName = SwFile.WindowsDirectory + "\Designer Suite 2005.ini"
        Dim objIniFile As New SwIniFile(strIniFileName)
        ds.Application.IniFile = objIniFile
        strPath = SwFile.FileSpecWithTrailingSlash(objIniFile.ReadEntry("application", "InstallPath", SwFile.FileSpecWithTrailingSlash(SwFile.ApplicationPath(2)), True))
        ds.Application.ApplicationPath = strPath
        ds.Application.PartsDatabasePath = VeltaLiaGlobals.Current.PartsDatabasePath
        ds.Application.PartPropsDatabasePath = SwFile.ApplicationPathWithTrailingSlash + "Resources\Databases\DS2005.mdb"

        Return ds
    End Function
    Public Shared Function GetPartsDatabaseFileName() As String
        Return VeltaLiaGlobals.Current.PartsDatabasePath
    End Function
    Public Shared Function GetPartsDatabaseConnection() As SwDbConnection
        Return New SwDbConnection(VeltaLiaGlobals.Current.PartsDatabasePath)
    End Function
    ''' <summary>
    ''' strError is filled by ExecuteDataRow. Callers test the returned row for Nothing rather than
    ''' reading the error text.
    ''' </summary>
    Public Shared Function GetPartRecord(ByVal strMfgPartNumber As String, ByRef strError As String) As DataRow
        Dim objDb As SwDbConnection = VeltaLiaDsPartsDbInterface.GetPartsDatabaseConnection
        Dim drPart As DataRow
        Dim strSql As String

        ' The part number passes through SwString.StrSql before it is joined into the query text.
        strSql = "SELECT * FROM qryParts WHERE MfgPartNumber = " + SwString.StrSql(strMfgPartNumber)
        drPart = objDb.ExecuteDataRow(strSql, "Parts", strError)
        Return drPart
    End Function
    Public Shared Function LoadCategoriesAndLaborCodes() As String
        Const CstrLaborCodesWorksheetName As String = "[LaborCodes$]"
        Const CstrCategoryLaborCodesWorksheetName As String = "[CategoryLaborCodes$]"
        Const CstrSoccLaborCodeMapWorksheetName As String = "[SoccLaborCodeMap$]"

        Dim objDb As SwDbConnection
        Dim dtCat As DataTable
        Dim strError As String = String.Empty
        Dim strSql As String
        Dim rowCategory As DataRow
        Dim strCategoryClass As String
        Dim rowLaborCode As DataRow
        Dim strLaborCode As String
        Dim dtLaborCodes As DataTable
        Dim dtCategoryLaborCodes As DataTable

        ' This guard makes the load run at most once per process.
        If mvarCategoriesInitialized Then Return String.Empty

        objDb = VeltaLiaDsPartsDbInterface.GetPartsDatabaseConnection
        ' Blank category classes are filtered out. DISTINCT means each class reaches
        ' GetOrCreateCategory once from this query.
        strSql = "SELECT DISTINCT CategoryClass FROM qryParts WHERE CategoryClass <> '' ORDER BY CategoryClass"

        dtCat = objDb.ExecuteDataTable(strSql, "Parts", strError)
        ' Every failed query jumps to Done, which keeps whatever has loaded so far and returns the
        ' error text.
        If dtCat Is Nothing Then GoTo Done

        For Each rowCategory In dtCat.Rows
            strCategoryClass = SwDataRow.GetStringValue(rowCategory, "CategoryClass", "", "")
            Debug.WriteLine(strCategoryClass)
            CategoryList.GetOrCreateCategory(strCategoryClass)
        Next

        Dim CstrLaborCodesFile As String = SwFile.ApplicationPathWithTrailingSlash() + "Resources\Databases\Category Labor Codes.xls"
        Dim objDbLaborCodesXls As New SwDbConnection(CstrLaborCodesFile)

        strSql = "SELECT * FROM " + CstrLaborCodesWorksheetName
        dtLaborCodes = objDbLaborCodesXls.ExecuteDataTable(strSql, "LaborCodes", strError)
        If dtLaborCodes Is Nothing Then GoTo Done
        LaborCodes.LoadFromDataTable(dtLaborCodes)

        strSql = "SELECT * FROM " + CstrCategoryLaborCodesWorksheetName
        dtCategoryLaborCodes = objDbLaborCodesXls.ExecuteDataTable(strSql, "CatLaborCodes", strError)
        If dtCategoryLaborCodes Is Nothing Then GoTo Done

        ' Rows may name classes that are absent from the parts database; GetOrCreateCategory adds
        ' them. Each row's factors are read against LaborCodes, so the labor code worksheet must
        ' be loaded before this loop.
        For Each rowLaborCode In dtCategoryLaborCodes.Rows
            strCategoryClass = SwDataRow.GetStringValue(rowLaborCode, "CategoryClass", "", "")
            Dim objCategory As VeltaLiaDsPartsCategory = CategoryList.GetOrCreateCategory(strCategoryClass)
            objCategory.LaborFactors.LoadFromDataRow(rowLaborCode, LaborCodes)
        Next

        strSql = "SELECT * FROM " + CstrSoccLaborCodeMapWorksheetName
        Dim dtSoccLaborCodeMap As DataTable = objDbLaborCodesXls.ExecuteDataTable(strSql, "SoccLaborCodeMap", strError)
        ' The map worksheet is optional. If its query yields no table, loading still finishes, but
        ' the error text from that query is still returned.
        If Not dtSoccLaborCodeMap Is Nothing Then
            SoccLaborCodeMapTable = New SwLookupTable(dtSoccLaborCodeMap)
            SoccLaborCodeMapTable.IgnoreErrors = True
        End If

Done:
        mvarCategoriesInitialized = True
        Return strError
    End Function
    ''' <summary>
    ''' This is the silent variant. If no category or ancestor has labor factors, qtPart is left
    ''' unchanged.
    ''' </summary>
    Public Shared Sub GetLaborFactorsFromCategoryClass(ByVal qtPart As Node.Parts.VeltaLiaPartNode, ByVal strCategoryClass As String)
        Dim objCategory As VeltaLiaDsPartsCategory = CategoryList.FindBestCategory(strCategoryClass)

        If objCategory Is Nothing Then Exit Sub

        ' Example: a part whose category C has no factors, under a parent B that has some, gets
        ' B's factors. Its source is then described with B's dot-joined full path.
        Do While objCategory.LaborFactors.Count() = 0
            objCategory = objCategory.ParentCategory
            If objCategory Is Nothing Then Exit Sub
        Loop

        ' The factors are cloned, so later edits to the part's factors do not change the shared
        ' category.
        qtPart.LaborFactors = objCategory.LaborFactors.Clone
        qtPart.LaborFactors.SourceDescription = "Based on Part Category '" + objCategory.CategoryNameFullPath(".") + "'"
    End Sub
    ''' <summary>
    ''' Performs the same climb as GetLaborFactorsFromCategoryClass, but starts from the part's
    ''' database record. It returns a message for each failure case and an empty string on success.
    ''' </summary>
    Public Shared Function GetLaborFactorsFromPartNumber(ByVal qtPart As Node.Parts.VeltaLiaPartNode, ByVal strPartNumber As String) As String
        Dim strError As String = String.Empty
        Dim drPart As DataRow = VeltaLiaDsPartsDbInterface.GetPartRecord(strPartNumber, strError)
        ' The query's strError is discarded, so this one message covers both an unknown part and a
        ' failed query.
        If drPart Is Nothing Then
            Return "Cannot determine category class for part number '" + strPartNumber + "'"
        End If

        Dim strCategoryClass As String = SwDataRow.GetStringValue(drPart, "CategoryClass", "", "")
        Dim objCategory As VeltaLiaDsPartsCategory = CategoryList.FindBestCategory(strCategoryClass)
        If objCategory Is Nothing Then
            Return "CategoryClass '" + strCategoryClass + "' not found."
        End If

        Do While objCategory.LaborFactors.Count() = 0
            objCategory = objCategory.ParentCategory
            If objCategory Is Nothing Then
                Return "CategoryClass '" + strCategoryClass + "' (and its parent classes, if any) has no defined labor factors."
            End If
        Loop

        qtPart.LaborFactors = objCategory.LaborFactors.Clone
        qtPart.LaborFactors.SourceDescription = "Based on Part Category '" + objCategory.CategoryNameFullPath(".") + "'"
        Return String.Empty
    End Function
End Class
