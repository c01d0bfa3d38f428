' Keeps process-wide caches of schema and parts-engineering lookup tables, builds empty in-memory
' tables shaped like the parts tables, and deletes imported rows by import source. Each cache
' class holds a shared DataTable plus an SwLookupTable built over it. Its Initialize queries the
' database once, and later calls return at once unless a reload is forced. The outer Initialize
' loads these caches in a fixed order per flag group, and the Find and Get methods read the shared
' fields, so the matching Initialize must have succeeded first. Errors come back as strings, where
' an empty string means success.
Option Strict On
Option Explicit On

Imports Aldenor.Data
Imports Aldenor.Types

#Region "VeltaLiaPzDataTables"

Namespace Pz

Public Class VeltaLiaPzDataTables

#Region "Schema Tables"

	''' <summary>
	''' Caches the Pz_Schema_Tables rows for primary-key lookups and for listing which tables can be
	''' imported.
	''' </summary>
	Public Class Pz_Schema_Tables

		''' <summary>
		''' Shared by the whole process: Nothing until Initialize gets rows back, then reused by
		''' every later call until a forced reload.
		''' </summary>
		Private Shared dtTables As DataTable
		Private Shared ltTables As SwLookupTable

		Public Shared Function Initialize( _
			connPz As SwDbConnection, _
			Optional boolForceReload As Boolean = False) As String

			Dim strError As String = String.Empty

			' Cache guard: once loaded, repeat calls return an empty string without touching the
			' database, and boolForceReload = True re-runs the query.
			If dtTables IsNot Nothing AndAlso boolForceReload = False Then
				Return String.Empty
			End If

			' ORDER BY DisplayOrder fixes the order in which GetImportableTableList returns names.
			Dim strSelect As String = "SELECT * FROM Pz_Schema_Tables ORDER BY DisplayOrder"

			dtTables = connPz.ExecuteDataTable(strSelect, strError)
			' On a failed query dtTables becomes Nothing, so the next call queries again, while
			' ltTables keeps what it held before and strError carries the message.
			If dtTables Is Nothing Then
			Else
				ltTables = New SwLookupTable(dtTables, true)
			End If

			Return strError

		End Function

		''' <summary>
		''' Finds the row whose TableName equals the argument and returns its PrimaryKey text, or an
		''' empty string for an unknown table. ltTables must already have been built by Initialize.
		''' </summary>
		Public Shared Function GetPrimaryKey(strTableName As String) As String

			Dim dr As DataRow
			Dim strError As String = String.Empty

			' The lookup's error text stays local and is dropped, and only a Nothing result is
			' acted on.
			dr = ltTables.FindRow("TableName", strTableName, strError)
			If dr Is Nothing Then Return String.Empty

			 Return SwDataRow.GetStringValue(dr, "PrimaryKey", "", "")

		End Function

		''' <summary>
		''' Walks every cached schema row and collects TableName for rows flagged IsImportable,
		''' giving an empty list when none are flagged. It reads dtTables directly, so Initialize
		''' must have run.
		''' </summary>
		Public Shared Function GetImportableTableList() As List(Of String)

			Dim listReturn As New List(Of String)
			Dim blnIsImportable As Boolean
			Dim strTableName As String

			For Each dr As DataRow In dtTables.Rows
				blnIsImportable = SwDataRow.GetBooleanValue(dr, "IsImportable")
				If blnIsImportable Then
					strTableName = SwDataRow.GetStringValue(dr, "TableName", "", "")
					listReturn.Add(strTableName)
				End If
			Next

			Return listReturn

		End Function

	End Class

#End Region

#Region "Schema PropertyIndex"

	''' <summary>
	''' Caches vw_Pz_Schema_PropertyIndexEx and answers property lookups by full name, bare name or
	''' ID.
	''' </summary>
	Public Class Pz_Schema_PropertyIndex

		Private Shared dtPropertyIndex As DataTable
		Private Shared ltPropertyIndex As SwLookupTable

		Public Shared Function Initialize( _
			connPz As SwDbConnection, _
			Optional boolForceReload As Boolean = False) As String

			Dim strError As String = String.Empty

			If dtPropertyIndex IsNot Nothing AndAlso boolForceReload = False Then
				Return String.Empty
			End If

			Dim strSelect As String = "SELECT * FROM vw_Pz_Schema_PropertyIndexEx"

			dtPropertyIndex = connPz.ExecuteDataTable(strSelect, strError)
			If dtPropertyIndex Is Nothing Then
			Else
				ltPropertyIndex = New SwLookupTable(dtPropertyIndex, True)
			End If

			Return strError

		End Function

		''' <summary>
		''' Builds the key as Class.Property, so "Valve" and "Size" give "Valve.Size". It matches
		''' that key against the view's PropertyFullName column, which must hold the same dotted
		''' form. Returns -1 when no row matches.
		''' </summary>
		Public Shared Function FindPropertyID(strClassName As String, strPropertyName As String) As Integer

			Dim dr As DataRow
			Dim strError As String = String.Empty
			Dim strFindClassPdn As String = strClassName & "." & strPropertyName

			dr = ltPropertyIndex.FindRow("PropertyFullName", strFindClassPdn, strError)
			If dr Is Nothing Then Return -1
			Return SwDataRow.GetIntegerValue(dr, "PropertyID", 0, 0)

		End Function

		''' <summary>
		''' Matches on PropertyName alone, so if several classes share a name, FindRow decides which
		''' row is used. Returns -1 when none match.
		''' </summary>
		Public Shared Function FindPropertyID(strPropertyName As String) As Integer

			Dim dr As DataRow
			Dim strError As String = String.Empty

			dr = ltPropertyIndex.FindRow("PropertyName", strPropertyName, strError)
			If dr Is Nothing Then Return -1
			Return SwDataRow.GetIntegerValue(dr, "PropertyID", 0, 0)

		End Function

		''' <summary>
		''' An unknown ID returns 0, the same value as a property whose PropertyValueCount is zero,
		''' so callers cannot tell the two apart from the result.
		''' </summary>
		Public Shared Function FindPropertyValueCount(intPropertyID As Integer) As Integer

			Dim dr As DataRow
			Dim strError As String = String.Empty

			dr = ltPropertyIndex.FindRow("PropertyID", intPropertyID, strError)
			If dr Is Nothing Then Return 0
			Return SwDataRow.GetIntegerValue(dr, "PropertyValueCount", 0, 0)

		End Function

		''' <summary>
		''' An unknown ID gives False, the same answer as a property not marked IsIntegerEnum.
		''' </summary>
		Public Shared Function PropertyIsIntegerEnum(intPropertyID As Integer) As Boolean

			Dim dr As DataRow
			Dim strError As String = String.Empty

			dr = ltPropertyIndex.FindRow("PropertyID", intPropertyID, strError)
			If dr Is Nothing Then Return false
			return SwDataRow.GetBooleanValue(dr, "IsIntegerEnum")

		End Function

		''' <summary>
		''' Same test keyed by PropertyName instead of PropertyID, again giving False for a name
		''' that is not found.
		''' </summary>
		Public Shared Function PropertyIsIntegerEnum(strPropertyName As String) As Boolean

			Dim dr As DataRow
			Dim strError As String = String.Empty

			dr = ltPropertyIndex.FindRow("PropertyName", strPropertyName, strError)
			If dr Is Nothing Then Return false
			return SwDataRow.GetBooleanValue(dr, "IsIntegerEnum")

		End Function

	End Class

#End Region

#Region "Schema PropertyValues"

	''' <summary>
	''' Caches vw_Pz_Schema_PropertyValuesEx and maps between display text and integer values in
	''' both directions, using dotted key columns the view provides.
	''' </summary>
	Public Class Pz_Schema_PropertyValues

		Private Shared dtPropertyValues As DataTable
		Private Shared ltPropertyValues As SwLookupTable

		Public Shared Function Initialize( _
			connPz As SwDbConnection, _
			Optional boolForceReload As Boolean = False) As String

			Dim strError As String = String.Empty

			If dtPropertyValues IsNot Nothing AndAlso boolForceReload = False Then
				Return String.Empty
			End If

			Dim strSelect As String = "SELECT * FROM vw_Pz_Schema_PropertyValuesEx"

			dtPropertyValues = connPz.ExecuteDataTable(strSelect, strError)
			If dtPropertyValues Is Nothing Then
			Else
				ltPropertyValues = New SwLookupTable(dtPropertyValues, true)
			End If

			Return strError

		End Function

		''' <summary>
		''' Joins the three parts with dots, so "Valve", "Size" and "Large" give "Valve.Size.Large",
		''' and looks that up in LookupKeyCnPnPdt, which the view must build the same way. A miss
		''' returns intNotFound, which is -1 unless the caller passes another value.
		''' </summary>
		Public Shared Function FindPropertyValue( _
			strClassName As String, _
			strPropertyName As String, _
			strPropertyDisplayText As String, _
			Optional intNotFound As Integer = -1) As Integer

			Dim dr As DataRow
			Dim strError As String = String.Empty
			Dim strFindKey As String = _
				strClassName & "." & _
				strPropertyName & "." & _
				strPropertyDisplayText

			dr = ltPropertyValues.FindRow("LookupKeyCnPnPdt", strFindKey, strError)
			If dr Is Nothing Then Return intNotFound
			return SwDataRow.GetIntegerValue(dr, "PropertyValue", 0, 0)

		End Function

		''' <summary>
		''' Two-part variant for callers without a class: "Size" and "Large" give "Size.Large",
		''' matched against LookupKeyPnPdt.
		''' </summary>
		Public Shared Function FindPropertyValue( _
			strPropertyName As String, _
			strPropertyDisplayText As String, _
			Optional intNotFound As Integer = -1) As Integer

			Dim dr As DataRow
			Dim strError As String = String.Empty
			Dim strFindKey As String = _
				strPropertyName & "." & _
				strPropertyDisplayText

			dr = ltPropertyValues.FindRow("LookupKeyPnPdt", strFindKey, strError)
			If dr Is Nothing Then Return intNotFound
			return SwDataRow.GetIntegerValue(dr, "PropertyValue", 0, 0)

		End Function

		''' <summary>
		''' Reverse lookup from value to text: "Size" and 3 give "Size.3", matched against
		''' LookupKeyPnPv. A miss returns strNotFound, empty by default.
		''' </summary>
		Public Shared Function FindPropertyDisplayText( _
			strPropertyName As String, _
			intPropertyValue As Integer, _
			Optional strNotFound As String = "") As String

			Dim dr As DataRow
			Dim strError As String = String.Empty
			Dim strFindKey As String = _
				strPropertyName & "." & _
				intPropertyValue.ToString()

			dr = ltPropertyValues.FindRow("LookupKeyPnPv", strFindKey, strError)
			If dr Is Nothing Then Return strNotFound
			return SwDataRow.GetStringValue(dr, "PropertyDisplayText", "", "")

		End Function
		
		''' <summary>
		''' Same reverse lookup keyed by property ID: ID 12 and value 3 give "12.3", matched against
		''' LookupKeyPiPv.
		''' </summary>
		Public Shared Function FindPropertyDisplayText( _
			intPropertyID As Integer, _
			intPropertyValue As Integer, _
			Optional strNotFound As String = "") As String

			Dim dr As DataRow
			Dim strError As String = String.Empty
			Dim strFindKey As String = _
				intPropertyID.ToString() & "." & _
				intPropertyValue.ToString()

			dr = ltPropertyValues.FindRow("LookupKeyPiPv", strFindKey, strError)
			If dr Is Nothing Then Return strNotFound
			return SwDataRow.GetStringValue(dr, "PropertyDisplayText", "", "")

		End Function

	End Class

#End Region

#Region "Schema ImportSources"

	Public Class Pz_Schema_ImportSources

		''' <summary>
		''' Returns the ID for an import source name and inserts a new row when none exists, so
		''' later calls with the same name find and reuse that row's ID.
		''' </summary>
		Public Shared Function GetImportSourceID( _
			conn As SwDbConnection, _
			strImportSource As String, _
			ByRef strError As String) As Integer

			Dim strSql As String
			Dim dr As DataRow
			Dim intImportSourceID As Integer

			strSql = _
				"SELECT * FROM Pz_Schema_ImportSources WHERE ImportSource = " & _
				SwString.StrSql(strImportSource)

			dr = conn.ExecuteDataRow(strSql, "ImportSource", strError)
			' A failed lookup returns 0 and leaves the message in the ByRef strError, so callers
			' should test strError rather than the returned ID.
			If strError <> String.Empty Then Return 0

			If dr IsNot Nothing Then Return SwDataRow.GetIntegerValue(dr, "ImportSourceID", 0, 0)

			' Entry Does Not Already Exist in Table, Create It Now

            strSql = _
                "INSERT INTO Pz_Schema_ImportSources (ImportSource) VALUES (" & _
                SwString.StrSql(strImportSource) & "); SELECT @@IDENTITY;"

            ' The batch inserts the row, and SELECT @@IDENTITY then returns the last identity
            ' value generated in the session, which becomes the new ImportSourceID.
            intImportSourceID = conn.ExecuteScalarInteger(strSql, strError, 0)

			' Return Newly Created Import Source
			Return intImportSourceID

		End Function

	End Class

#End Region

#Region "PartsEng Database Lookup Tables"

	''' <summary>
	''' Caches Pz_PartsEng_IoPointTypes and filters the cached rows by category.
	''' </summary>
	Public Class Pz_PartsEng_IoPointTypes

		Private Shared dt As DataTable
		Private Shared lt As SwLookupTable

		Public Shared Function Initialize( _
			connPz As SwDbConnection, _
			Optional boolForceReload As Boolean = False) As String

			Dim strError As String = String.Empty

			If dt IsNot Nothing AndAlso boolForceReload = False Then
				Return String.Empty
			End If

			' ORDER BY IoPointTypeIndex sets the order of the rows that FindByIoPointTypeCategory
			' returns.
			Dim strSelect As String = "SELECT * FROM Pz_PartsEng_IoPointTypes ORDER BY IoPointTypeIndex"

			dt = connPz.ExecuteDataTable(strSelect, strError)
			' On a failed query dt is Nothing, so the next Initialize retries, and lt is left
			' untouched.
			If dt Is Nothing Then Return strError
			lt = New SwLookupTable(dt, True)

			Return strError

		End Function

		''' <summary>
		''' Scans every cached row and keeps those whose IoPointTypeCategory equals the argument
		''' exactly. The list holds the cached DataRow objects themselves, so editing them edits the
		''' cache. An unmatched category yields an empty list.
		''' </summary>
		Public Shared Function FindByIoPointTypeCategory(strPointTypeCategory As String) As List(Of DataRow)

			Dim dr As DataRow
			Dim strCategory As String
			Dim listPointTypes As New List(Of DataRow)

			For Each dr In dt.Rows

				strCategory = SwDataRow.GetStringValue(dr, "IoPointTypeCategory", "", "")
				If strCategory = strPointTypeCategory Then

					listPointTypes.Add(dr)

				End If

			Next

			Return listPointTypes

		End Function

	End Class

	''' <summary>
	''' Caches vw_Pz_PartsEng_SoftwareTags sorted by SoftwareTag, lists tags per category and
	''' resolves a tag's description.
	''' </summary>
	Public Class Pz_PartsEng_SoftwareTags

		Private Shared dt As DataTable
		Private Shared lt As SwLookupTable

		Public Shared Function Initialize( _
			connPz As SwDbConnection, _
			Optional boolForceReload As Boolean = False) As String

			Dim strError As String = String.Empty

			If dt IsNot Nothing AndAlso boolForceReload = False Then
				Return String.Empty
			End If

			Dim strSelect As String = "SELECT * FROM vw_Pz_PartsEng_SoftwareTags ORDER BY SoftwareTag"

			dt = connPz.ExecuteDataTable(strSelect, strError)
			If dt Is Nothing Then Return strError
			lt = New SwLookupTable(dt, True)

			Return strError

		End Function

		Public Shared Function GetSoftwareTagList(strPointType As String) As List(Of String)

			Dim listReturn As New List(Of String)
			Dim drows() As DataRow
			Dim dr As DataRow
			Dim strSoftwareTag As String

			' DataTable.Select takes a filter expression, so each single quote in the argument is
			' doubled to stay inside the string literal; A'B becomes 'A''B'.
			drows = dt.Select("PointTypeCategory = '" & Replace(strPointType, "'", "''") & "'")

			For Itr As Integer = 0 To drows.Length - 1

				dr = drows(Itr)

				strSoftwareTag = SwDataRow.GetStringValue(dr, "SoftwareTag", "", "")
				' Rows whose SoftwareTag reads empty are skipped, and duplicate tags are not
				' removed.
				If strSoftwareTag = String.Empty Then
				Else
					listReturn.Add(strSoftwareTag)
				End If

			Next

			Return listReturn

		End Function

		''' <summary>
		''' Exact lookup on SoftwareTag through lt, which returns an empty string for an unknown
		''' tag.
		''' </summary>
		Public Shared Function GetDescriptionFromSoftwareTag(strSoftwareTag As String) As String

			Dim dr As DataRow
			Dim strError As String = String.Empty

			dr = lt.FindRow("SoftwareTag", strSoftwareTag, strError)
			If dr Is Nothing Then Return String.Empty

			Return SwDataRow.GetStringValue(dr, "Description", "", "")

		End Function

	End Class

	''' <summary>
	''' Caches the vw_Pz_PartsEng_PartPointListByIoPointTypeCategory view and hands the whole table
	''' out through DataTable.
	''' </summary>
	Public Class Pz_PartsEng_PartPointListByIoPointTypeCategory

		Private Shared dt As DataTable
		Private Shared lt As SwLookupTable

		''' <summary>
		''' Returns the shared cached table itself, or Nothing before a successful Initialize. Any
		''' change a caller makes to it is seen by every other caller.
		''' </summary>
		Public Shared ReadOnly Property DataTable As DataTable
			Get
				Return dt
			End Get
		End Property

		Public Shared Function Initialize( _
			connPz As SwDbConnection, _
			Optional boolForceReload As Boolean = False) As String

			Dim strError As String = String.Empty

			If dt IsNot Nothing AndAlso boolForceReload = False Then
				Return String.Empty
			End If

			Dim strSelect As String = "SELECT * FROM vw_Pz_PartsEng_PartPointListByIoPointTypeCategory"

			dt = connPz.ExecuteDataTable(strSelect, strError)
			If dt Is Nothing Then Return strError
			lt = New SwLookupTable(dt, True)

			Return strError

		End Function

	End Class

	''' <summary>
	''' Same cache pattern over vw_Pz_PartsEng_PartPointListByIoPointType, with the whole table
	''' exposed through DataTable.
	''' </summary>
	Public Class Pz_PartsEng_PartPointListByIoPointType

		Private Shared dt As DataTable
		Private Shared lt As SwLookupTable

		Public Shared ReadOnly Property DataTable As DataTable
			Get
				Return dt
			End Get
		End Property

		Public Shared Function Initialize( _
			connPz As SwDbConnection, _
			Optional boolForceReload As Boolean = False) As String

			Dim strError As String = String.Empty

			If dt IsNot Nothing AndAlso boolForceReload = False Then
				Return String.Empty
			End If

			Dim strSelect As String = "SELECT * FROM vw_Pz_PartsEng_PartPointListByIoPointType"

			dt = connPz.ExecuteDataTable(strSelect, strError)
			If dt Is Nothing Then Return strError
			lt = New SwLookupTable(dt, True)

			Return strError

		End Function

	End Class

#End Region

#Region "Pz_Parts Data Table"

	Public Class Pz_Parts

		''' <summary>
		''' Builds an empty, unbound DataTable with the Pz_Parts column names and types. Column
		''' order matters to any code that fills rows positionally with Rows.Add.
		''' </summary>
		Public Shared Function GetEmptyDataTable() As DataTable

			Dim dt As DataTable = New DataTable

			dt.Columns.Add("PartUID", GetType(Int32))
			dt.Columns.Add("ImportSourceID", GetType(Int32))

			dt.Columns.Add("ClassID", GetType(Int32))
			dt.Columns.Add("LocaleInDs8", GetType(Boolean))
			dt.Columns.Add("LocaleInTacXls", GetType(Boolean))
			dt.Columns.Add("CategoryClass", GetType(String))

			dt.Columns.Add("DatabaseName", GetType(String))
			dt.Columns.Add("ImportSource", GetType(String))
			dt.Columns.Add("MfgID", GetType(String))
			dt.Columns.Add("MfgPartNumber", GetType(String))
			dt.Columns.Add("MfgListPrice", GetType(Decimal))

			dt.Columns.Add("UnitOfMeasure", GetType(String))
			dt.Columns.Add("Description", GetType(String))
			dt.Columns.Add("DescriptionShort", GetType(String))

			dt.Columns.Add("PhysWidth", GetType(Single))
			dt.Columns.Add("PhysHeight", GetType(Single))
			dt.Columns.Add("PhysDepth", GetType(Single))
			dt.Columns.Add("PhysUnits", GetType(String))

			dt.Columns.Add("IsTopPart", GetType(Boolean))
			dt.Columns.Add("IsNewConstructionPart", GetType(Boolean))
			dt.Columns.Add("AcctQtyOnHand", GetType(Double))

			dt.Columns.Add("IsAccessory", GetType(Boolean))
			dt.Columns.Add("HasAccessory", GetType(Boolean))
			dt.Columns.Add("AccessoryClass", GetType(String))

			Return dt

		End Function

	End Class

#End Region

#Region "Pz_Parts_Vendors Data Table"

	Public Class Pz_Parts_Vendors

		Public Shared Function GetEmptyDataTable() As DataTable

			Dim dt As DataTable = New DataTable

			dt.Columns.Add("PartUID", GetType(Int32))
			dt.Columns.Add("ImportSourceID", GetType(Int32))

			dt.Columns.Add("VendorID", GetType(String))
			dt.Columns.Add("VendorPartNumber", GetType(String))
			dt.Columns.Add("VendorPartIsActive", GetType(Boolean))
			dt.Columns.Add("VendorPartIsPreferred", GetType(Boolean))

			' The column is typed Int32, and AddRow passes a PzVendorPriceMethod value into this
			' slot.
			dt.Columns.Add("VendorPriceMethod", GetType(Int32))
			dt.Columns.Add("VendorDiscountCode", GetType(String))
			dt.Columns.Add("VendorListPrice", GetType(Double))

			Return dt

		End Function

		''' <summary>
		''' Appends one row positionally: Rows.Add with a value list fills columns in the order
		''' GetEmptyDataTable created them. The nine arguments must stay aligned with those nine
		''' columns, and dt should come from GetEmptyDataTable.
		''' </summary>
		Public Shared Sub AddRow( _
			dt As DataTable, _
			intPartUID As Integer, _
			intImportSourceID As Integer, _
			strVendorID As String, _
			strVendorPartNumber As String, _
			boolVendorPartIsActive As Boolean, _
			boolVendorPartIsPreferred As Boolean, _
			intVendorPriceMethod As PzVendorPriceMethod, _
			strVendorDiscountCode As String, _
			dblVendorListPrice As Double)

			dt.Rows.Add( _
				intPartUID, _
				intImportSourceID, _
				strVendorID, _
				strVendorPartNumber, _
				boolVendorPartIsActive, _
				boolVendorPartIsPreferred, _
				intVendorPriceMethod, _
				strVendorDiscountCode, _
				dblVendorListPrice _
				)

		End Sub

	End Class

#End Region

#Region "Pz_Parts_Files Data Table"

	Public Class Pz_Parts_PdfFiles

		Public Shared Function GetEmptyDataTable() As DataTable

			Dim dt As DataTable = New DataTable

			dt.Columns.Add("PartUID", GetType(Int32))
			dt.Columns.Add("ImportSourceID", GetType(Int32))

			dt.Columns.Add("PdfType", GetType(Int32))
			dt.Columns.Add("PdfFileName", GetType(String))

			Return dt

		End Function

		''' <summary>
		''' Positional like the vendor AddRow: PartUID, ImportSourceID, PdfType and PdfFileName must
		''' match the four columns of GetEmptyDataTable in that order.
		''' </summary>
		Public Shared Sub AddRow( _
			dt As DataTable, _
			intPartUID As Integer, _
			intImportSourceID As Integer, _
			intPdfType As Integer, _
			strPdfFileName As String)

			dt.Rows.Add( _
				intPartUID, _
				intImportSourceID, _
				intPdfType, _
				strPdfFileName)

		End Sub

	End Class

#End Region

#Region "Pz_Parts_DsFields Data Table"

	Public Class Pz_Parts_DsFields

		''' <summary>
		''' Builds the empty in-memory shape for Pz_Parts_DsFields, which leads with PartUID and
		''' ImportSourceID like the other part tables.
		''' </summary>
		Public Shared Function GetEmptyDataTable() As DataTable

			Dim dt As DataTable = New DataTable

			dt.Columns.Add("PartUID", GetType(Int32))
			dt.Columns.Add("ImportSourceID", GetType(Int32))

			dt.Columns.Add("IsTestedPart", GetType(Boolean))
			dt.Columns.Add("DsPartLookupCode", GetType(String))

			dt.Columns.Add("SoccCategory", GetType(String))
			dt.Columns.Add("SoccSortA", GetType(String))
			dt.Columns.Add("SoccSortB", GetType(String))
			dt.Columns.Add("SoccBitmap", GetType(String))
			dt.Columns.Add("SoccIOType", GetType(Integer))

			dt.Columns.Add("D4", GetType(String))
			dt.Columns.Add("D5", GetType(String))
			dt.Columns.Add("D6", GetType(String))

			dt.Columns.Add("T1", GetType(String))
			dt.Columns.Add("T2", GetType(String))
			dt.Columns.Add("T3", GetType(String))
			dt.Columns.Add("T4", GetType(String))
			dt.Columns.Add("T5", GetType(String))

			dt.Columns.Add("T6", GetType(String))
			dt.Columns.Add("T7", GetType(String))
			dt.Columns.Add("T8", GetType(String))
			dt.Columns.Add("T9", GetType(String))

			dt.Columns.Add("T10", GetType(String))
			dt.Columns.Add("T11", GetType(String))
			dt.Columns.Add("T12", GetType(String))
			dt.Columns.Add("T13", GetType(String))
			dt.Columns.Add("T14", GetType(String))
			dt.Columns.Add("T15", GetType(String))

			dt.Columns.Add("T16", GetType(String))
			dt.Columns.Add("T17", GetType(String))
			dt.Columns.Add("T18", GetType(String))
			dt.Columns.Add("T19", GetType(String))
			dt.Columns.Add("T20", GetType(String))
			dt.Columns.Add("T21", GetType(String))

			dt.Columns.Add("T22", GetType(String))
			dt.Columns.Add("T23", GetType(String))
			dt.Columns.Add("T24", GetType(String))
			dt.Columns.Add("T25", GetType(String))
			dt.Columns.Add("T26", GetType(String))

			dt.Columns.Add("TA", GetType(String))

			Return dt

		End Function

	End Class

#End Region

	''' <summary>
	''' The values act as bits: PzParts = 3 sets both the Schema (1) and PartsEng (2) bits, so
	''' Initialize loads both groups for it and nothing beyond them.
	''' </summary>
	Public Enum InitializeFlags
		Schema = 1
		PartsEng = 2
		PzParts = 3
	End Enum

	''' <summary>
	''' Loads the requested cache groups into the shared fields of the classes above and stops at
	''' the first non-empty error, so classes later in the order stay unloaded. boolForceReload is
	''' passed to every cache it touches.
	''' </summary>
	Public Shared Function Initialize( _
		connPz As SwDbConnection, _
		intFlags As InitializeFlags, _
		Optional boolForceReload As Boolean = False _
		) As String

		Dim strError As String = String.Empty

		' Worked case: for intFlags = PzParts (3), 3 And 1 = 1 > 0, so the schema caches load, and
		' further down 3 And 2 = 2 > 0, so the PartsEng caches load too. Flags of 0 load nothing
		' and return an empty string.
		If (intFlags And InitializeFlags.Schema) > 0 Then

			' Loads Tables, then PropertyIndex, then PropertyValues, and a failure in one skips
			' the rest.
			strError = Pz_Schema_Tables.Initialize(connPz, boolForceReload)
			If strError <> String.Empty Then Return strError

			strError = Pz_Schema_PropertyIndex.Initialize(connPz, boolForceReload)
			If strError <> String.Empty Then Return strError

			strError = Pz_Schema_PropertyValues.Initialize(connPz, boolForceReload)
			If strError <> String.Empty Then Return strError

		End If

		If (intFlags And InitializeFlags.PartsEng) > 0 Then

			strError = Pz_PartsEng_IoPointTypes.Initialize(connPz, boolForceReload)
			If strError <> String.Empty Then Return strError

			strError = Pz_PartsEng_SoftwareTags.Initialize(connPz, boolForceReload)
			If strError <> String.Empty Then Return strError

			strError = Pz_PartsEng_PartPointListByIoPointTypeCategory.Initialize(connPz, boolForceReload)
			If strError <> String.Empty Then Return strError

			strError = Pz_PartsEng_PartPointListByIoPointType.Initialize(connPz, boolForceReload)
			If strError <> String.Empty Then Return strError

		End If

		' Reaching this line means every requested load succeeded, so strError is empty.
		Return strError

	End Function

	''' <summary>
	''' Deletes every row for one import source from each listed table in order, Pz_Parts first, by
	''' calling the three-argument overload for each table. The loop stops at the first error, so
	''' earlier tables are already cleared and later ones keep their rows. Returns an empty string
	''' when all eight succeed.
	''' </summary>
	Public Shared Function DeleteRecordsByImportSourceID(
		conn As SwDbConnection,
		intImportSourceID As Integer) As String

		Dim strError As String = String.Empty
		Dim strTables() As String = New String() {
			"Pz_Parts",
			"Pz_Parts_PdfFiles",
			"Pz_Parts_Vendors",
			"Pz_Parts_DsFields",
			"Pz_Parts_ValveBodies",
			"Pz_Parts_Actuators",
			"Pz_Parts_ValveAssemblies",
			"Pz_Parts_Sensors"
			}

		For Each strTable As String In strTables

			strError = DeleteRecordsByImportSourceID(conn, intImportSourceID, strTable)
			If strError <> String.Empty Then Exit For

		Next

		Return strError

	End Function

	''' <summary>
	''' Runs one DELETE against the named table for the given ImportSourceID and returns the error
	''' text ExecuteNonQuery leaves in strError. The table name is placed into the SQL as given, so
	''' it must name a table that has an ImportSourceID column.
	''' </summary>
	Public Shared Function DeleteRecordsByImportSourceID(
		conn As SwDbConnection,
		intImportSourceID As Integer,
		strTableName As String) As String

		Dim strError As String = String.Empty
		Dim strSql As String = String.Empty

		' The integer is concatenated as its digits, so ID 7 on Pz_Parts gives DELETE FROM
		' Pz_Parts WHERE ImportSourceID = 7.
		strSql = _
			"DELETE FROM " & strTableName & " WHERE ImportSourceID = " & intImportSourceID

		conn.ExecuteNonQuery(strSql, strError)
		If strError <> String.Empty Then
		Else
		End If

		Return strError

	End Function

End Class

End Namespace

#End Region
