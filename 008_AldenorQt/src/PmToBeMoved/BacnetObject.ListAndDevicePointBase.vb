' Keeps lists of BACnet points and their shared base type, and moves them between Excel
' worksheets, a Niagara XML file and in-memory objects. Points are read from a worksheet through
' an OLE query, and each row fills a new item through its DataRow setter. They can also be built
' from the child "node" elements of one device element in the XML. Either way, SetParentDevice
' then points every item at the owning device. Two lists can be merged by case-insensitive name
' into entries holding CompareA/CompareB references, which are written to a comparison sheet. Both
' export paths sort the list in place by name first.
Imports System.String
Imports System.Xml

Imports Excel = Microsoft.Office.Interop.Excel

Imports Aldenor.Math.SwMath
Imports Aldenor.Xml.SwXml
Imports Aldenor.Types
Imports Aldenor.Types.SwString

Imports Aldenor.Data.SwDataRow
Imports Aldenor.Office
Imports Aldenor.Office.SwExcel

Imports Aldenor.Qt.Types
Imports Aldenor.Qt.Node.Devices.Bacnet
Imports Aldenor.Qt.Node.Devices.Niagara

Namespace PmToBeMoved
Public Class BacnetObjectList
	Inherits SwPhysicalNetworkDevicePointList(Of BacnetObject)

	''' <summary>
	''' Set to True only by MergeLists and copied by Clone; nothing in this class reads it to choose
	''' an export.
	''' </summary>
	Public IsMergedList As Boolean

	Public Sub New()
		MyBase.New()

		Me.IsMergedList = False
	End Sub

	''' <summary>
	''' Each point is copied through its own Clone, then every copy is repointed at the given
	''' device, so the result can belong to a different device than the source list.
	''' </summary>
	Public Function Clone(ByVal deviceBacnet As VeltaLiaBacnetDeviceNode) As BacnetObjectList

		Dim listClone As New BacnetObjectList
		listClone.IsMergedList = IsMergedList

		For Each pt As BacnetObject In Me
			listClone.Add(pt.Clone())
		Next

		listClone.SetParentDevice(deviceBacnet)

		Return listClone
	End Function

	''' <summary>
	''' Overwrites ParentDevice on each point; an empty list is left unchanged.
	''' </summary>
	Public Sub SetParentDevice(ByVal deviceBacnet As VeltaLiaBacnetDeviceNode)
		For Each pt As BacnetObject In Me
			pt.ParentDevice = deviceBacnet
		Next
	End Sub

	''' <summary>
	''' For a list of 12 points this gives "12 BACnet Objects".
	''' </summary>
	Public Function ToString() As String
		Return Me.Count.ToString + " BACnet Objects"
	End Function

	Public Sub SortByName()
		' Sorts this list itself, not a copy, so calling either export reorders the caller's list.
		Me.Sort(New BacnetObject.NameComparer)
	End Sub

	''' <summary>
	''' If NewWorkbook fails, Nothing is returned and strError keeps its message. Otherwise strError
	''' is replaced by the result of filling the sheet.
	''' </summary>
	Public Function ToExcel(ByRef strError As String) As Excel.Worksheet

		Dim errMsg As String = String.Empty
		Dim xlSheet As Excel.Worksheet = SwExcel.Application.NewWorkbook(strError, Nothing)

		If xlSheet Is Nothing Then Return Nothing

		strError = ToExcel(xlSheet)

		Const defaultWorkbookPrefix As String = "Sheet"

		Dim xlBook As Excel.Workbook = SwExcel.Worksheet.GetWorksheetParent(xlSheet)

		' The returned sheet is deleted without a check, so the new workbook must contain sheets
		' named Sheet2 and Sheet3.
		SwExcel.Workbook.GetWorksheetByName(xlBook, defaultWorkbookPrefix + "2").Delete()
		SwExcel.Workbook.GetWorksheetByName(xlBook, defaultWorkbookPrefix + "3").Delete()

		Return xlSheet
	End Function

	''' <summary>
	''' Writes a bold header in row 1 and one row per point below it. Boolean flags appear as "X" or
	''' an empty cell.
	''' </summary>
	Public Function ToExcel(ByVal xlSheet As Excel.Worksheet) As String

		Dim strError As String = String.Empty
		Dim rowIdx As Integer = 1

		' The header order must match the value array below and the column numbers centred after
		' the loop. Names such as Name, Description and Log are also the column names
		' LoadFromDataRow reads.
		Dim headerRow() As String = { _
		  "Name", _
		  "ObjectType", _
		  "InstanceNumber", _
		  "Description", _
		  "IncludeInUnc", _
		  "Log", _
		  "PollType", _
		  "InOut", _
		  "UseLiteVersion", _
		  "UnitsIndex", _
		  "Precision", _
		  "ActiveText", _
		  "InactiveText", _
		  "MultistateValues", _
		  "PositionX", _
		  "PositionY"}

		SwExcel.Cell.SetCellRowValues(xlSheet, rowIdx, 1, headerRow)
		SwExcel.Range.GetRangeOfRows(xlSheet, rowIdx, rowIdx).Font.Bold = True

		Me.SortByName()

		For Each pt As BacnetObject In Me

			' The index is raised before writing, so with n points the data fills rows 2 to n+1
			' under the header.
			rowIdx += 1

			SwExcel.Cell.SetCellRowValues(xlSheet, rowIdx, 1, New String() { _
			  pt.Name, _
			  pt.ObjectType.ToString, _
			  pt.InstanceNumber.ToString, _
			  pt.Description, _
				SwString.IIf(pt.IncludeInUnc, "X", ""), _
				SwString.IIf(pt.CreateLog, "X", ""), _
			  pt.PollType.ToString, _
			  pt.InOutType.ToString, _
				SwString.IIf(pt.UseLiteVersion, "X", ""), _
			  pt.UnitsIndex.ToString, _
			  pt.Precision.ToString, _
			  pt.ActiveText, _
			  pt.InactiveText, _
			  pt.MultiStateValues.ToString, _
			  pt.PositionX.ToString, _
			  pt.PositionY.ToString} _
			)

		Next

		' Column numbers are 1-based positions in headerRow, for example 3 is InstanceNumber and 5
		' is IncludeInUnc. Inserting a header column shifts all of them.
		SwExcel.Range.CenterColumn(xlSheet, 3)
		SwExcel.Range.CenterColumn(xlSheet, 5)
		SwExcel.Range.CenterColumn(xlSheet, 6)
		SwExcel.Range.CenterColumn(xlSheet, 8)
		SwExcel.Range.CenterColumn(xlSheet, 9)
		SwExcel.Range.CenterColumn(xlSheet, 9)
		SwExcel.Range.CenterColumn(xlSheet, 10)
		SwExcel.Range.CenterColumn(xlSheet, 11)
		SwExcel.Range.CenterColumn(xlSheet, 12)
		SwExcel.Range.CenterColumn(xlSheet, 13)
		SwExcel.Range.CenterColumn(xlSheet, 15)
		SwExcel.Range.CenterColumn(xlSheet, 16)

		SwExcel.Range.AutoFitColumns(xlSheet, 1, headerRow.Length, -1)
		SwExcel.Worksheet.SetWorksheetName(xlSheet, "Bacnet Objects")

		' Row 1 repeats on every printed page. Zoom must be False for FitToPagesWide/Tall to
		' apply, giving one page wide and up to 100 tall. "&F" and "&D" are Excel footer codes for
		' file name and date.
		With xlSheet.PageSetup
			.PrintTitleRows = "$1:$1"
			.LeftMargin = xlSheet.Application.InchesToPoints(0.5)
			.RightMargin = xlSheet.Application.InchesToPoints(0.5)
			.TopMargin = xlSheet.Application.InchesToPoints(0.75)
			.BottomMargin = xlSheet.Application.InchesToPoints(0.75)
			.PrintGridlines = True
			.CenterHorizontally = True
			.Orientation = Excel.XlPageOrientation.xlLandscape
			.Zoom = False
			.FitToPagesWide = 1
			.FitToPagesTall = 100
			.CenterFooter = "&F"
			.RightFooter = "&D"
		End With

		Return strError
	End Function

	''' <summary>
	''' The list is returned even when strError is set, so it may be empty or hold only the rows
	''' read before the failure.
	''' </summary>
	Public Shared Function FromExcel(ByVal strFileName As String, _
																	 ByVal strWorkbookName As String, _
																	 ByVal device As VeltaLiaBacnetDeviceNode, _
																	 ByRef strError As String) As BacnetObjectList

		Dim listPoints As New BacnetObjectList

		strError = LoadFromExcel(listPoints, strFileName, strWorkbookName)
		listPoints.SetParentDevice(device)

		Return listPoints
	End Function

	''' <summary>
	''' Aborts on the first point that reports an error and returns Nothing, with that message left
	''' in strError.
	''' </summary>
	Public Shared Function FromNiagaraXml( _
	 ByVal strNiagaraXmlFileName As String, _
	 ByVal strBacnetDeviceSwid As String, _
	 ByVal device As VeltaLiaBacnetDeviceNode, _
	 ByVal tableUnits As VeltaLiaEngineeringUnitsTable, _
	 ByRef strError As String) As BacnetObjectList

		Dim gtm As New VeltaLiaNiagaraDeviceNode(strNiagaraXmlFileName, "2.305.514.v1", True, strError)

		' The loader reports failure through strError, so a non-empty message counts as failure
		' even when an object was built.
		If gtm Is Nothing OrElse strError <> String.Empty Then Return Nothing

		Dim xmlGtmBacDevice As XmlElement = gtm.FindNodeBySwid(strBacnetDeviceSwid)

		If xmlGtmBacDevice Is Nothing Then
			strError = "Unable to find BACnet Device Object with swid '" + strBacnetDeviceSwid + "'"
			Return Nothing
		End If

		Dim points As New BacnetObjectList

		For Each xmlPoint As XmlElement In GetChildElementList(xmlGtmBacDevice, "node", True, Nothing)
			Dim pt As New BacnetObject(xmlPoint, tableUnits, strError)
			If strError <> String.Empty Then Return Nothing

			' Elements that produce an Unknown object type are dropped without any message.
			If Not pt.ObjectType = BacnetObjectType.Unknown Then points.Add(pt)

		Next

		points.SetParentDevice(device)

		Return points
	End Function

	''' <summary>
	''' The first pass wraps each point of A in a new entry of the same name. The second pass pairs
	''' each B point with the first entry whose name matches ignoring case, or adds a B-only entry.
	''' For A {AHU1, FAN} and B {fan, VAV} the result is AHU1 (A only), FAN (both, named as in A)
	''' and VAV (B only).
	''' </summary>
	Public Shared Function MergeLists(ByVal listA As BacnetObjectList, ByVal listB As BacnetObjectList) As BacnetObjectList

		Dim listMerged As New BacnetObjectList
		listMerged.IsMergedList = True

		For Each ptA As BacnetObject In listA
			Dim ptMerged As New BacnetObject(ptA.Name)
			ptMerged.CompareA = ptA
			listMerged.Add(ptMerged)
		Next

		For Each ptB As BacnetObject In listB

			' A repeated name in B finds the entry made for the earlier B point, so the later
			' point overwrites CompareB.
			Dim ptMerged As BacnetObject = listMerged.FindByName(ptB.Name)

			If Not ptMerged Is Nothing Then
				ptMerged.CompareB = ptB
			Else
				ptMerged = New BacnetObject(ptB.Name)
				ptMerged.CompareB = ptB
				listMerged.Add(ptMerged)
			End If
		Next


		Return listMerged
	End Function

	''' <summary>
	''' Same flow as ToExcel, but the workbook's other default sheets are kept.
	''' </summary>
	Public Function MergedListToExcel(ByRef strError As String) As Excel.Worksheet

		Dim errMsg As String = String.Empty
		Dim xlSheet As Excel.Worksheet = SwExcel.Application.NewWorkbook(strError, Nothing)

		If xlSheet Is Nothing Then Return Nothing

		strError = MergedListToExcel(xlSheet)

		Return xlSheet
	End Function

	''' <summary>
	''' Columns 2 and 3 mark presence in A and B; the remaining seven show attributes of whichever
	''' side exists.
	''' </summary>
	Public Function MergedListToExcel(ByVal xlSheet As Excel.Worksheet) As String

		Dim strError As String = String.Empty
		Dim rowIdx As Integer = 1

		Dim headerRow() As String = { _
		  "Name", _
		  "In A", _
		  "In B", _
		  "ObjectType", _
		  "InstanceNumber", _
		  "Description", _
		  "UnitsIndex", _
		  "UseLiteVersion", _
		  "PositionX", _
		  "PositionY"}

		SwExcel.Cell.SetCellRowValues(xlSheet, rowIdx, 1, headerRow)
		SwExcel.Range.GetRangeOfRows(xlSheet, rowIdx, rowIdx).Font.Bold = True

		Me.SortByName()

		For Each pt As BacnetObject In Me

			rowIdx += 1

			' MergeLists always sets at least one side. With the first two branches covering the
			' one-sided cases, the Else branch is left with both set, and it reads both.
			If Not pt.CompareA Is Nothing AndAlso pt.CompareB Is Nothing Then
				SwExcel.Cell.SetCellRowValues(xlSheet, rowIdx, 1, New String() { _
															pt.Name, _
															"X", _
															"", _
														  pt.CompareA.ObjectType.ToString, _
														  pt.CompareA.InstanceNumber.ToString, _
														  pt.CompareA.Description, _
														  pt.CompareA.UnitsIndex.ToString, _
														SwString.IIf(pt.CompareA.UseLiteVersion, "X", ""), _
														  pt.CompareA.PositionX.ToString, _
														  pt.CompareA.PositionY.ToString} _
													)
			ElseIf pt.CompareA Is Nothing AndAlso Not pt.CompareB Is Nothing Then

				SwExcel.Cell.SetCellRowValues(xlSheet, rowIdx, 1, New String() { _
															pt.Name, _
															"", _
															"X", _
														  pt.CompareB.ObjectType.ToString, _
														  pt.CompareB.InstanceNumber.ToString, _
														  pt.CompareB.Description, _
														  pt.CompareB.UnitsIndex.ToString, _
														SwString.IIf(pt.CompareB.UseLiteVersion, "X", ""), _
														  pt.CompareB.PositionX.ToString, _
														  pt.CompareB.PositionY.ToString} _
													)
			Else
				' Each attribute goes through CompareString, so matching values show once and
				' differing ones show as "A | B".
				SwExcel.Cell.SetCellRowValues(xlSheet, rowIdx, 1, New String() { _
															pt.Name, _
															"X", _
															"X", _
														  CompareString(pt.CompareA.ObjectType.ToString, pt.CompareB.ObjectType.ToString), _
														  CompareString(pt.CompareA.InstanceNumber.ToString, pt.CompareB.InstanceNumber.ToString), _
														  CompareString(pt.CompareA.Description, pt.CompareB.Description), _
														  CompareString(pt.CompareA.UnitsIndex.ToString, pt.CompareB.UnitsIndex.ToString), _
														  CompareString(SwString.IIf(pt.CompareA.UseLiteVersion, "X", ""), SwString.IIf(pt.CompareB.UseLiteVersion, "X", "")), _
														  CompareString(pt.CompareA.PositionX.ToString, pt.CompareB.PositionX.ToString), _
														  CompareString(pt.CompareA.PositionY.ToString, pt.CompareB.PositionY.ToString)} _
													)
			End If


		Next

		SwExcel.Range.CenterColumn(xlSheet, 2)
		SwExcel.Range.CenterColumn(xlSheet, 3)
		SwExcel.Range.CenterColumn(xlSheet, 5)
		SwExcel.Range.CenterColumn(xlSheet, 7)
		SwExcel.Range.CenterColumn(xlSheet, 8)
		SwExcel.Range.CenterColumn(xlSheet, 9)
		SwExcel.Range.CenterColumn(xlSheet, 10)
		SwExcel.Range.CenterColumn(xlSheet, 11)

		SwExcel.Range.AutoFitColumns(xlSheet, 1, headerRow.Length, -1)
		SwExcel.Worksheet.SetWorksheetName(xlSheet, "Compare Bacnet Objects")

		With xlSheet.PageSetup
			.PrintTitleRows = "$1:$1"
			.LeftMargin = xlSheet.Application.InchesToPoints(0.5)
			.RightMargin = xlSheet.Application.InchesToPoints(0.5)
			.TopMargin = xlSheet.Application.InchesToPoints(0.75)
			.BottomMargin = xlSheet.Application.InchesToPoints(0.75)
			.PrintGridlines = True
			.CenterHorizontally = True
			.Orientation = Excel.XlPageOrientation.xlLandscape
			.Zoom = False
			.FitToPagesWide = 1
			.FitToPagesTall = 100
			.CenterFooter = "&F"
			.RightFooter = "&D"
		End With

		Return strError
	End Function

	''' <summary>
	''' Equal inputs return one copy, for example "5" and "5" give "5". Otherwise both are joined:
	''' "3" and "7" give "3 | 7".
	''' </summary>
	Private Function CompareString(ByVal strA As String, ByVal strB As String) As String
		If strA = strB Then Return strA

		Return strA + " | " + strB
	End Function

End Class


''' <summary>
''' Base type holding the fields shared by all network points. It is filled from a DataRow and
''' copied with CloneFields.
''' </summary>
Public MustInherit Class SwPhysicalNetworkDevicePoint

  Public Name As String = String.Empty

  Public Description As String = String.Empty
  Public UnitsIndex As Integer
  Public Precision As Integer

  Public ActiveText As String = String.Empty
  Public InactiveText As String = String.Empty
	Public MultiStateValues As New SwMultistateValueList

  Public CreateLog As Boolean

  Public InputLpid As String = String.Empty


	''' <summary>
	''' This public field also backs PmGenXmlElement, so assigning it directly bypasses any override
	''' of that property's setter.
	''' </summary>
	Public mvarPmGenXmlElement As XmlElement
	Public PmGenStationUnc As VeltaLiaNiagaraDeviceNode

	Public Sub New()

	End Sub

	Public Sub New(ByVal strName As String)
		Me.Name = strName
	End Sub

	Private mvarDataRow As DataRow

	''' <summary>
	''' The setter does not simply store the row. It runs LoadFromDataRow, which overwrites the
	''' fields and keeps the row reference last.
	''' </summary>
	Public Property DataRow() As DataRow
		Get
			Return mvarDataRow
		End Get
		Set(ByVal dr As DataRow)
      ' A literal passed to a ByRef parameter becomes a temporary in VB, so any warning from the
      ' load is discarded.
      LoadFromDataRow(dr, String.Empty)
		End Set
	End Property

	''' <summary>
	''' Each column is read by name with a default, so a sheet missing a column leaves empty text or
	''' 0 rather than failing.
	''' </summary>
	Public Overridable Sub LoadFromDataRow(ByVal dr As DataRow, ByRef strWarning As String)

		Name = GetStringValue(dr, "Name", "", "")

		Description = GetStringValue(dr, "Description", "", "")
		UnitsIndex = GetIntegerValue(dr, "UnitsIndex", 0, 0)
		Precision = GetIntegerValue(dr, "Precision", 0, 0)

		ActiveText = GetStringValue(dr, "ActiveText", "", "")
		InactiveText = GetStringValue(dr, "InactiveText", "", "")
		' The multistate parse is the only step here that may add text to strWarning.
		MultiStateValues = SwMultistateValueList.FromString(GetStringValue(dr, "MultiStateValues", "", ""), strWarning, ",;")

		' CreateLog is read from the "Log" column, the same name ToExcel writes.
		CreateLog = SwBoolean.Parse(GetStringValue(dr, "Log", "", ""))

		InputLpid = GetStringValue(dr, "InputLpid", "", "")

    mvarDataRow = dr

	End Sub

	''' <summary>
	''' Because this goes through the setter, a derived override of LoadFromDataRow runs during the
	''' base constructor, before the derived class's own field initialisers.
	''' </summary>
	Public Sub New(ByVal dr As DataRow)
		DataRow = dr
	End Sub

	Public Overridable Property PmGenXmlElement() As XmlElement
    Get
      Return mvarPmGenXmlElement
    End Get
		Set(ByVal value As XmlElement)
			mvarPmGenXmlElement = value
		End Set
	End Property

  ''' <summary>
  ''' Copies the fields this base type loads from a row. DataType and the PmGen members are not
  ''' copied here.
  ''' </summary>
  Public Overridable Sub CloneFields(ByVal ptDest As SwPhysicalNetworkDevicePoint)
    ptDest.Name = Name

    ptDest.Description = Description
    ptDest.UnitsIndex = UnitsIndex
    ptDest.Precision = Precision

    ptDest.ActiveText = ActiveText
    ptDest.InactiveText = InactiveText
    ptDest.MultiStateValues = MultiStateValues

    ptDest.CreateLog = CreateLog

    ptDest.InputLpid = InputLpid

    ' The row reference is copied directly, so the fields copied above are kept as they are and
    ' are not read again from the row.
    ptDest.mvarDataRow = mvarDataRow
  End Sub

	Public Function NiagaraCleanNodeName() As String
		Return VeltaLiaNiagaraXmlFile.Node.CleanNodeName(Name, "X_")
	End Function

	Private mvarDataType As VeltaLiaEngineeringPointDataType = VeltaLiaEngineeringPointDataType.Unknown

  Public Overridable Property DataType() As VeltaLiaEngineeringPointDataType
    Get
      Return mvarDataType
    End Get
    Set(ByVal Value As VeltaLiaEngineeringPointDataType)
      mvarDataType = Value
    End Set
  End Property

  ''' <summary>
  ''' Looks up UnitsIndex in the global table and returns an empty string when no entry is found,
  ''' for example an index left at 0 by a missing column.
  ''' </summary>
  Function NiagaraUnits() As String

    Dim ue As VeltaLiaEngineeringUnitsTableEntry = VeltaLiaEngineeringUnitsTable.GlobalTable.FindByIndex(UnitsIndex)
    If Not ue Is Nothing Then
      Return ue.NiagaraEngUnitsEnum
    End If

    Return String.Empty
  End Function

End Class

''' <summary>
''' T needs a public parameterless constructor so LoadFromExcel can create items before assigning
''' their DataRow.
''' </summary>
Public Class SwPhysicalNetworkDevicePointList(Of T As {SwPhysicalNetworkDevicePoint, New})
	Inherits List(Of T)

	Public Sub New()
		MyBase.New()

	End Sub

	Public Function ToString() As String
		Return Me.Count.ToString + " Points"
	End Function

	''' <summary>
	''' Linear search ignoring case that returns the first match, or Nothing when none is found.
	''' </summary>
	Public Function FindByName(ByVal strObjectName As String) As T

		For Each pt As T In Me
			If pt.Name.ToLower = strObjectName.ToLower Then Return pt
		Next

		Return Nothing
	End Function

	''' <summary>
	''' Appends to the given list without clearing it. Each row creates a T and assigns its DataRow,
	''' so the item type's LoadFromDataRow decides which fields are filled.
	''' </summary>
	Protected Shared Function LoadFromExcel(ByVal listPoints As SwPhysicalNetworkDevicePointList(Of T), ByVal strFileName As String, ByVal strWorkbookName As String) As String

		Dim strError As String = String.Empty

		Dim oleCn As New Aldenor.Data.SwDbConnection(strFileName)

		' In an OLE DB Excel query the "$" suffix addresses a worksheet by name. The WHERE clause
		' skips rows whose Name is empty or null.
		Dim sourceTableSql As String = "SELECT * FROM [" + strWorkbookName + "$] WHERE Name <> ''"
		Dim excelTable As DataTable = oleCn.ExecuteDataTable(sourceTableSql, "Objects", strError)

    If excelTable Is Nothing Then
      strError = SwString.StrSqlErrorMsg("Unable to Load List from " + strFileName, strError, sourceTableSql)
    Else
      For Each dr As DataRow In excelTable.Rows

        Dim newPoint As New T
        newPoint.DataRow = dr
        listPoints.Add(newPoint)

      Next
    End If

    ' Runs whether or not the load succeeded.
    Office.SwExcel.Application.KillAllDeadInstances()

    Return strError
  End Function

End Class
End Namespace
