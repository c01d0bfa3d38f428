' Loads the valve bodies of the current region that are used by some valve assembly, and keeps
' them in one DataTable behind ValveDataView, whose row filter and sort shape every later query. A
' second view over the same table carries an application filter and raises an event when it is
' rebuilt. GetValvesByGroup pivots the valves into one row per group key, with one column per
' rating and body size pair whose cells list part numbers. Those column headers are text such as
' "Cv = 2.5", a line break, then the size, and several methods parse that text back into values,
' filters and a sort order. The constructor must succeed before any other member is used, because
' ValveDataView stays Nothing on failure.
Imports Aldenor.Data
Imports Aldenor.Dalvirix.Data
Imports Aldenor.Types

Public Class ValveTable
	Inherits DalvirixTable
	Public Event ValveApplicationDataViewChanged(ByVal sender As Object, ByVal e As System.EventArgs)

	Private mvarCurrentCv As Double
	''' <summary>
	''' Main view; its RowFilter and Sort apply to every ToTable call made through it.
	''' </summary>
	Private mvarValveDataView As DataView
	Private mvarValveApplicationDataView As DataView
	''' <summary>
	''' Last filters applied; the setters compare against them to skip rebuilding for an unchanged
	''' filter.
	''' </summary>
	Private mvarApplicationFilter As String
	Private mvarValveFilter As String

	Public Property CurrentCv() As Double
		Get
			Return mvarCurrentCv
		End Get
		Set(ByVal Value As Double)
			mvarCurrentCv = Value
		End Set
	End Property

	Public Property ValveFilter() As String
		Get
			Return mvarValveFilter
		End Get
		Set(ByVal Value As String)
			mvarValveFilter = Value
		End Set
	End Property

	Public Property ApplicationFilter() As String
		Get
			Return mvarApplicationFilter
		End Get
		Set(ByVal Value As String)
			mvarApplicationFilter = Value
		End Set
	End Property

	Public Property ValveApplicationDataView() As DataView
		Get
			Return mvarValveApplicationDataView
		End Get
		Set(ByVal Value As DataView)
			mvarValveApplicationDataView = Value
		End Set
	End Property

	Public Property ValveDataView() As DataView
		Get
			Return mvarValveDataView
		End Get
		Set(ByVal Value As DataView)
			mvarValveDataView = Value
		End Set
	End Property

	''' <summary>
	''' Errors are returned through strError; on a non-empty error the constructor exits before
	''' ValveDataView is assigned.
	''' </summary>
	Public Sub New(ByRef strError As String)
		Dim datTable As DataTable
		Dim intRegion As DalvirixRegion
		Dim strEnums() As String
		Dim strSQL As String
		Dim row As DataRow

		intRegion = DalvirixGlobals.Current.Region
		' For example, region EU gives "WHERE Region = 2"; the subquery drops bodies that no valve
		' assembly references.
		strSQL = "SELECT * FROM ValveBodies" & _
			" WHERE Region = " & CInt(intRegion) & _
			" AND MfgPartnumber IN (SELECT ValveMfgPartNumber FROM ValveAssemblies)"

		datTable = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataTable(strSQL, "Valves", strError)

		If strError <> String.Empty Then Exit Sub

		strEnums = New String() {"ValveBodyStyle", "ValvePattern", "ValveConnection", _
				  "ValveBodyTrim", "ValveBodyRating", "ValveBodySize", "ValveMaxTemp"}

		PopulateEnumerations(datTable, strEnums)
		PopulateEnumeration(datTable, "ActuatorValveCloseOff",
			 "ValveCloseOffPressure")

		' EU rows get their datasheet and description rewritten in the table itself, before any
		' view exists, so every view sees the parsed text.
		If DalvirixGlobals.Current.Region = DalvirixRegion.EU Then
			For Each row In datTable.Rows
				row("ValveDatasheet") = ParseDatasheetColumn(SwDataRow.GetStringValue(row, "ValveDatasheet", "", ""))
				row("ValveDescription") = ParseDatasheetColumn(SwDataRow.GetStringValue(row, "ValveDescription", "", ""))
			Next
		End If

		ValveDataView = New DataView(datTable)

	End Sub

	Public Sub SetSorting(ByVal strSort As String)
		ValveDataView.Sort = strSort
	End Sub

	''' <summary>
	''' The application view is a new view over the same underlying table, so the valve filter does
	''' not narrow it. As VB treats Nothing as equal to an empty string, a first call with "" exits
	''' early and leaves ValveApplicationDataView as Nothing.
	''' </summary>
	Public Sub SetApplicationFilter(ByVal strFilter As String)
		If ApplicationFilter = strFilter Then Exit Sub
		ApplicationFilter = strFilter
		ValveApplicationDataView = New DataView(ValveDataView.Table)
		ValveApplicationDataView.RowFilter = strFilter
		RaiseEvent ValveApplicationDataViewChanged(Nothing, Nothing)
	End Sub
	''' <summary>
	''' Unlike the application filter, this changes the main view in place, so distinct values,
	''' group keys and GetValvesByGroup all see only the filtered rows.
	''' </summary>
	Public Sub SetValveFilter(ByVal strFilter As String)
		If ValveFilter = strFilter Then Exit Sub
		ValveFilter = strFilter
		ValveDataView.RowFilter = strFilter
	End Sub

	Public Function GetDistinctValues(ByVal strColumnName As String) As DataTable
		Return GetDistinctValues(New String() {strColumnName})
	End Function

	''' <summary>
	''' Distinct combinations of the given columns over the rows currently visible through the
	''' filtered, sorted main view.
	''' </summary>
	Public Function GetDistinctValues(ByVal strColumnNames() As String) As DataTable
		'get rows (Distinct)
		Return ValveDataView.ToTable(True, strColumnNames)
	End Function

	''' <summary>
	''' Distinct on the key together with its text columns, so a key whose rows differ in any of
	''' these texts produces more than one row.
	''' </summary>
	Public Function GetGroupKeys() As DataTable
		Dim strColumnNames() As String

		strColumnNames = New String() {"ValveGroupKey", "ValveBodyStyleText", "ValveBodyRatingText", _
								"ValveMaxTempText", "ValveBodyTrimText", "ValvePatternText"}

		Return GetDistinctValues(strColumnNames)
	End Function

    ''' <summary>
    ''' Builds the pivot: the first listed column chooses the rating, and distinct rating and size
    ''' combinations sorted by rating then ValveBodySize fix the column order. Each valve of a group
    ''' with a non-zero rating then appends its part number to the cell under its own header. For
    ''' example, group G1 with valves A and B both at Cv 1.6 and size 1 gives one cell "A,B" under
    ''' "Cv = 1.6", line break, "1". Columns are added for zero ratings too, but such cells stay
    ''' empty.
    ''' </summary>
    Public Function GetValvesByGroup(ByVal intRegion As DalvirixRegion, ByVal boolIncludeBodySize As Boolean, ByVal boolIsPressureIndependent As Boolean, ByVal boolUseCv60 As Boolean) As DataTable
        Dim dataTableKeys As DataTable
        Dim dataTableFull As DataTable
        Dim dataViewKeys As DataView
        Dim listColumns As List(Of String)
        Dim datTable As DataTable
        Dim dataRowView As DataRowView
        Dim dataRowKey As DataRow
        Dim dataRowsFiltered() As DataRow
        Dim dataRowFilteredCurrent As DataRow
        Dim strGroupKey As String
        Dim strValveMfgPartNumberList As String
        Dim strColumnName As String

        'get list of keys
        dataTableKeys = GetGroupKeys()

        'get list of columns
        listColumns = New List(Of String)
        If boolIsPressureIndependent = False Then
            If boolUseCv60 = False Then
                listColumns.Add("ValveCvRating")
            Else
                listColumns.Add("ValveCvRating60")
            End If

        Else
            listColumns.Add("ValveFlow")
        End If


        listColumns.Add("ValveBodySizeText")
        listColumns.Add("ValveBodySize")

        'get all column values
        dataTableFull = Me.GetDistinctValues(listColumns.ToArray)
        dataViewKeys = New DataView(dataTableFull)
        ' For example "ValveCvRating ASC, ValveBodySize".
        dataViewKeys.Sort = listColumns(0) & " ASC, ValveBodySize"
        For Each dataRowView In dataViewKeys
            dataTableKeys.Columns.Add(GetColumnHeaderText(dataRowView.Row, boolIsPressureIndependent, intRegion, boolUseCv60))
        Next

        'add columns
        datTable = ValveDataView.ToTable
        For Each dataRowKey In dataTableKeys.Rows
            strGroupKey = SwDataRow.GetStringValue(dataRowKey, "ValveGroupKey", "", "")

            'put all match rows in a cv/size sorted dataview
            dataRowsFiltered = datTable.Select("ValveGroupKey = '" & strGroupKey & "'")
            For Each dataRowFilteredCurrent In dataRowsFiltered
                If SwDataRow.GetDoubleValue(dataRowFilteredCurrent, listColumns(0), 0, 0) = 0 Then Continue For
                strColumnName = GetColumnHeaderText(dataRowFilteredCurrent, boolIsPressureIndependent, intRegion, boolUseCv60)
                ' The cell under this header holds the part numbers collected so far; the first
                ' one is stored alone and later ones are appended after a comma.
                strValveMfgPartNumberList = SwDataRow.GetStringValue(dataRowKey, strColumnName, "", "")
                If strValveMfgPartNumberList <> String.Empty Then
                    strValveMfgPartNumberList &= "," & SwDataRow.GetStringValue(dataRowFilteredCurrent, "MfgPartNumber", "", "")
                Else
                    strValveMfgPartNumberList = SwDataRow.GetStringValue(dataRowFilteredCurrent, "MfgPartNumber", "", "")
                End If
                dataRowKey(strColumnName) = strValveMfgPartNumberList
            Next
        Next

        Return dataTableKeys
    End Function

    ''' <summary>
    ''' Produces the header used both as pivot column name and as parse input: AM gives "Cv = 2.5"
    ''' plus line break plus size text, EU gives "Kvs = 4" plus line break plus "DN = 15", and
    ''' pressure independent valves use "Flow = ".
    ''' </summary>
    Public Function GetColumnHeaderText(ByVal valveRow As DataRow, ByVal boolPressureIndependent As Boolean, _
                                        ByVal intRegion As DalvirixRegion, ByVal boolUseCv60 As Boolean) As String
		Dim strGroupHeaderText As String

        strGroupHeaderText = String.Empty
        If boolPressureIndependent = True Then
            strGroupHeaderText = GetGroupHeaderText("ValveFlow", valveRow, intRegion)
        Else
            If boolUseCv60 = True Then
                strGroupHeaderText = GetGroupHeaderText("ValveCvRating60", valveRow, intRegion)
            Else
                strGroupHeaderText = GetGroupHeaderText("ValveCvRating", valveRow, intRegion)
            End If
        End If
		strGroupHeaderText &= GetGroupHeaderText("ValveBodySizeText", valveRow, intRegion)

		Return strGroupHeaderText
	End Function
	''' <summary>
	''' The Cv or Kvs prefix follows the intRegion argument, but the DN prefix follows the global
	''' region. A column name outside these cases gets only its value, with no prefix.
	''' </summary>
	Private Function GetGroupHeaderText(ByVal strColumnName As String, ByVal row As DataRow, _
		ByVal intRegion As DalvirixRegion) As String
		Dim strReturn As String

		strReturn = String.Empty

		Select Case strColumnName
			Case "ValveCvRating", "ValveCvRating60"

				If intRegion = DalvirixRegion.AM Then
					strReturn &= "Cv = "
				Else
					strReturn &= "Kvs = "
				End If

			Case "ValveBodySizeText"
                strReturn &= vbCrLf
				If DalvirixGlobals.Current.Region = DalvirixRegion.EU Then
					strReturn &= "DN = "
				End If
			Case "ValveFlow"
				strReturn = "Flow = "
		End Select

		strReturn &= SwDataRow.GetStringValue(row, strColumnName, "", "")


		Return strReturn

	End Function

    ''' <summary>
    ''' Inverse of GetColumnHeaderText: the number is written with invariant culture so the filter
    ''' expression always uses a decimal point. The header must contain a line break, since the size
    ''' text is taken from the second segment.
    ''' </summary>
    Public Function GetValvesFromHeaderText(ByVal strHeaderText As String, ByVal strValveGroupKey As String, Optional ByVal boolUseCv60 As Boolean = False) As DataRow()
        Dim dblCv As Double
        Dim strBuild As String
        Dim strFilter As String

        dblCv = GetValueFromHeaderText(strHeaderText)

        strFilter = String.Empty
        ' Headers without "Flow" are matched against ValveCvRating, or ValveCvRating60 for a grid built
        ' with the Cv60 option.
        If strHeaderText.Contains("Flow") = False Then
            strFilter = If(boolUseCv60, "ValveCvRating60 = ", "ValveCvRating = ") & dblCv.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            strFilter = "ValveFlow = " & dblCv.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If

        strBuild = strHeaderText.Split(New String() {vbCrLf}, StringSplitOptions.None)(1)
        strFilter &= " AND ValveBodySizeText = '" & strBuild.Trim & "' AND ValveGroupKey = '" & strValveGroupKey & "'"

        ' Searches the filtered main view, so valves hidden by the valve filter are not returned.
        Return ValveDataView.ToTable.Select(strFilter)

    End Function
    ''' <summary>
    ''' Takes the text between "=" and the line break, e.g. " 2.5 " from "Cv = 2.5" and a line
    ''' break; unparsable text yields 0.
    ''' </summary>
    Public Function GetValueFromHeaderText(ByVal strHeaderText As String) As Double
        Dim strBuild As String
        Dim dblValue As Double

        'get cv or flow
        strBuild = Aldenor.Types.SwString.StrFindInsideDelimiters(strHeaderText, "=", vbCrLf)
        dblValue = 0
        Double.TryParse(strBuild, dblValue)
        Return dblValue
    End Function

    ''' <summary>
    ''' AM takes the segment after the line break, EU takes the text after "DN =", e.g. "15"; the
    ''' ValveBodySize lookup table then maps that text to the region's integer size. A header
    ''' lacking the delimiter throws when index 1 is read.
    ''' </summary>
    Public Function GetBodySizeFromHeaderText(ByVal strHeaderText As String, ByVal intRegion As DalvirixRegion) As Integer
        Dim strBuild As String
        Dim lookup As LookUpTable


        strBuild = String.Empty
        If intRegion = DalvirixRegion.AM Then
            'get bodysize using IP units
            strBuild = strHeaderText.Split(New String() {vbCrLf}, StringSplitOptions.None)(1).Trim
        Else
            'get bodysize in DN
            strBuild = strHeaderText.Split(New String() {"DN ="}, StringSplitOptions.None)(1).Trim
        End If

        lookup = LookUpTableDictionary.FindLookUpTable("ValveBodySize")
        Return lookup.GetValue(strBuild, intRegion)

    End Function
    ''' <summary>
    ''' Orders headers the same way GetValvesByGroup orders columns: identical text is equal, then
    ''' rating or flow decides, e.g. Cv 1.6 before Cv 2.5, and only equal values fall back to body
    ''' size.
    ''' </summary>
    Public Function CompareHeaderTexts(ByVal strX As String, ByVal strY As String, _
                                       ByVal intRegion As DalvirixRegion) As Integer
        Dim intCompareResult As Integer
        Dim dblCV_X As Double
        Dim dblCV_Y As Double
        Dim intSize_X As Integer
        Dim intSize_Y As Integer

        If strX.Equals(strY) = True Then Return 0

        dblCV_X = GetValueFromHeaderText(strX)
        dblCV_Y = GetValueFromHeaderText(strY)

        'compare cvs
        intCompareResult = dblCV_X.CompareTo(dblCV_Y)
        If intCompareResult <> 0 Then Return intCompareResult

        intSize_X = GetBodySizeFromHeaderText(strX, intRegion)
        intSize_Y = GetBodySizeFromHeaderText(strY, intRegion)

        'compare body size
        Return intSize_X.CompareTo(intSize_Y)
    End Function


    ''' <summary>
    ''' Searches the whole underlying table, ignoring the view's filter, and returns the first match
    ''' or Nothing.
    ''' </summary>
    Public Function GetValveRow(ByVal strValveMfgPartNumber As String) As DataRow

        Dim dataRows() As DataRow
        dataRows = ValveDataView.Table.Select("MfgPartNumber = '" & strValveMfgPartNumber & "'")
        If dataRows.Length > 0 Then
            Return dataRows(0)
        End If

        Return Nothing
    End Function

	''' <summary>
	''' Empty part numbers and unknown valves both give an empty string rather than Nothing.
	''' </summary>
	Public Function GetDataSheetForValve(ByVal strValveMfgPartNumber As String) As String
        Dim dataRow As DataRow

		If strValveMfgPartNumber = String.Empty Then Return String.Empty

        dataRow = GetValveRow(strValveMfgPartNumber)
        If dataRow Is Nothing Then Return String.Empty

        Return SwDataRow.GetStringValue(dataRow, "ValveDataSheet", "", "")

	End Function

End Class
