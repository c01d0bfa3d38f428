Imports ADODB
Imports System.Windows.Forms

Imports Aldenor.Data.SwDataRow
Imports Aldenor.Office.SwVbe
Imports Aldenor.Office.SwExcel.Application
Imports Aldenor.Office.SwExcel.Cell
Imports Aldenor.Office.SwExcel.Range
Imports Aldenor.Office.SwExcel.Selection
Imports Aldenor.Office.SwExcel.Workbook
Imports Aldenor.Office.SwExcel.Worksheet
Imports Aldenor.IO.SwFile
Imports Aldenor.Types.SwString
Imports excel = Microsoft.Office.Interop.Excel
Namespace Aldenor.Office.DseReports
<CLSCompliant(False)>
Public Class DseReport
    Private msecSections As DseSectionCollection
    Private mfldFields As DseFieldCollection
    Private mstrFieldCodePrefix As String
    Private mstrFieldCodeSuffix As String
    Private mxlTemplate As excel.Worksheet
    Private mstrTemplateFileName As String
    Private mboolTemplateScanned As Boolean
    Private mboolFieldDefsImported As Boolean
    ''' <summary>
    ''' Column holding section codes; 0 when the template has none.
    ''' </summary>
    Private mintColControl As Integer
    Private mboolShowProgress As Boolean
    Private mrsData As Recordset
    Private mstrData(,) As String
    ''' <summary>
    ''' 0 means no array data; otherwise the current record row.
    ''' </summary>
    Private mintDataPtr As Integer
    Private mdtDataTable As DataTable
    Private mintDataTableRow As Integer
    Private mdvDataView As DataView
    Private mintDataViewRow As Integer
    Private mvarDataExtraValues As New Dictionary(Of String, String)
    Private mxlReport As excel.Worksheet
    Private mfrmProgress As New SwDseProgressForm
    Private mintRowDest As Integer

    ' Event declarations.
    Public Event AfterHeaderSectionGenerate(sender As Object, e As DseReportRunReportEventArgs)
    Public Event OnDetailSectionGenerate(sender As Object, e As DseReportRunReportEventArgs)
    Public Event AfterTemplateLoaded(sender As Object, e As EventArgs)

    Public ReadOnly Property Fields() As DseFieldCollection
        Get
            Return mfldFields
        End Get
    End Property
    Public ReadOnly Property Sections As DseSectionCollection
        Get
            Return msecSections
        End Get
    End Property
    Public Property xlTemplate As excel.Worksheet
        Get
            Return mxlTemplate
        End Get
        Set(NewTemplate As excel.Worksheet)
            ' Setting a sheet rescans it at once; setting Nothing releases the COM reference to
            ' the current sheet.
            mboolTemplateScanned = False
            If NewTemplate IsNot Nothing Then
                mxlTemplate = NewTemplate
                ScanTemplate()
            ElseIf mxlTemplate IsNot Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(mxlTemplate)
                mxlTemplate = Nothing
            End If
        End Set
    End Property
    Public Property TemplateFileName As String
        Get
            Return mstrTemplateFileName
        End Get
        Set(strTemplateFileName As String)
            mstrTemplateFileName = strTemplateFileName
        End Set
    End Property
    Public Property DataRecordset As Recordset
        Get
            Return mrsData
        End Get
        Set(NewData As Recordset)
            mrsData = NewData
        End Set
    End Property
    Public Property DataTable As DataTable
        Get
            Return mdtDataTable
        End Get
        Set(ByVal NewData As DataTable)
            mdtDataTable = NewData
        End Set
    End Property
    Public Property DataView As DataView
        Get
            Return mdvDataView
        End Get
        Set(ByVal NewData As DataView)
            mdvDataView = NewData
        End Set
    End Property
    ''' <summary>
    ''' Row 0 holds the field names matched by DataFieldCol, and rows 1 to UBound hold records.
    ''' Column 0 is not copied. A (3,4) array gives 3 records of 4 fields.
    ''' </summary>
    Public WriteOnly Property DataArray As String(,)
        Set(ByVal NewData As String(,))
            Dim intNumRows As Integer
            Dim intNumCols As Integer
            Dim intR As Integer
            Dim intC As Integer

            intNumRows = UBound(NewData, 1)
            intNumCols = UBound(NewData, 2)
            ReDim mstrData(intNumRows, intNumCols)

            For intR = 0 To intNumRows
                For intC = 1 To intNumCols
                    mstrData(intR, intC) = NewData(intR, intC)
                Next
            Next
            ' mintDataPtr 0 means no array was set; reading starts at row 1, after the names.
            mintDataPtr = 1
        End Set
    End Property
    Public ReadOnly Property DataExtraValues As Dictionary(Of String, String)
        Get
            Return mvarDataExtraValues
        End Get
    End Property
    ''' <summary>
    ''' Changing the prefix or suffix does not rescan; it takes effect at the next ScanTemplate.
    ''' </summary>
    Public Property FieldCodePrefix As String
        Get
            Return mstrFieldCodePrefix
        End Get
        Set(ByVal NewPrefix As String)
            mstrFieldCodePrefix = NewPrefix
        End Set
    End Property
    Public Property FieldCodeSuffix As String
        Get
            Return mstrFieldCodeSuffix
        End Get
        Set(ByVal NewSuffix As String)
            mstrFieldCodeSuffix = NewSuffix
        End Set
    End Property
    Default Public ReadOnly Property GetSection(ByVal strPosition As String) As DseSection
        Get
            Return msecSections.FindByPosition(strPosition)
        End Get
    End Property

    Public Sub New()
        MyBase.New()

        mfldFields = New DseFieldCollection
        msecSections = New DseSectionCollection

        mstrFieldCodePrefix = "<"
        mstrFieldCodeSuffix = ">"
    End Sub
    Public Sub New(strTemplateFileName As String, dtData As DataTable)
        Call Me.New()
        Me.TemplateFileName = strTemplateFileName
        Me.DataTable = dtData
    End Sub
    Public Sub New(strTemplateFileName As String, dvData As DataView)
        Call Me.New()
        Me.TemplateFileName = strTemplateFileName
        Me.DataView = dvData
    End Sub
    Public Shared Function RunReport(strTemplateFileName As String, dtData As DataTable, Optional boolShowProgressBar As Boolean = False) As excel.Workbook
        Dim dse As DseReport
        Dim intFlags As DseReportFlags

        dse = New DseReport(strTemplateFileName, dtData)
        ' StandAloneReport makes Excel visible at the end of the run.
        intFlags = DseReportFlags.StandAloneReport
        If boolShowProgressBar Then intFlags = intFlags Or DseReportFlags.ShowProgressBar
        RunReport = dse.RunReport(intFlags)
        dse = Nothing
    End Function
    Public Shared Function RunReport(strTemplateFileName As String, dvData As DataView, Optional boolShowProgressBar As Boolean = False) As excel.Workbook
        Dim dse As DseReport
        Dim intFlags As DseReportFlags

        dse = New DseReport(strTemplateFileName, dvData)
        intFlags = DseReportFlags.StandAloneReport
        If boolShowProgressBar Then intFlags = intFlags Or DseReportFlags.ShowProgressBar
        RunReport = dse.RunReport(intFlags)
        dse = Nothing
    End Function

#Region "Template Loading and Scanning Funtions"
    ''' <summary>
    ''' A field code starts with the prefix and ends with the suffix, compared case-insensitive, or
    ''' is a formula containing AGG anywhere.
    ''' </summary>
    Private Function IsFieldCode(ByRef str As String) As Boolean
        If UCase(Left(str, Len(mstrFieldCodePrefix))) = UCase(mstrFieldCodePrefix) Then
            If UCase(Right(str, Len(mstrFieldCodeSuffix))) = UCase(mstrFieldCodeSuffix) Then
                Return True
            End If
        End If
        If Left(str, 1) = "=" Then
            If InStr(UCase(str), "AGG") Then
                Return True
            End If
        End If
        Return False
    End Function
    Private Function GetFieldCode(ByRef str As String) As String
        ' This check is case-sensitive, unlike IsFieldCode; text without the exact prefix is
        ' returned whole. With the default markers "<Name>" gives "Name".
        If Left(str, Len(mstrFieldCodePrefix)) = mstrFieldCodePrefix Then
            'Standard dse field code...
            Return Mid(Left(str, Len(str) - Len(mstrFieldCodeSuffix)), Len(mstrFieldCodePrefix) + 1)
        Else
            'Alternative style field code...
            Return str
        End If
    End Function
    ''' <summary>
    ''' Every formula is treated as an aggregate; any other code is a field name.
    ''' </summary>
    Private Function GetFieldCodeType(ByRef str As String) As DseFieldType
        If Left(str, 1) = "=" Then
            Return DseFieldType.AggregateFormula
        Else
            Return DseFieldType.DatabaseField
        End If
    End Function
    ''' <summary>
    ''' xlApp is ByRef so a caller passing Nothing receives the instance created here. A failed open
    ''' quits that instance, even one the caller supplied.
    ''' </summary>
    Public Function LoadTemplate(Optional ByRef xlApp As excel.Application = Nothing) As Boolean
        'Open, load and scan a template from disk...
        Dim xlBook As excel.Workbook

        If xlApp Is Nothing Then xlApp = New excel.Application

        'Open the template file.
        On Error Resume Next
        xlBook = xlApp.Workbooks.Open(mstrTemplateFileName)
        If Err.Number > 0 Then
            MsgBox("Unable to load report template """ & mstrTemplateFileName & """:" & Err.Description)
            xlApp.Quit()
            Return False
        End If
        On Error GoTo 0

        'Point the template at the active worksheet in the opened workbook.
        mxlTemplate = SwExcel.Workbook.GetActiveWorksheet(xlBook)
        ScanTemplate()
        LoadTemplate = True
    End Function
    ''' <summary>
    ''' Rebuilds Fields and Sections, so references to the old collections go stale. Rows are
    ''' absolute sheet rows because the scan always starts at row 1. Fields are numbered from 1
    ''' left-to-right, top-to-bottom, so each section's fields form the range FieldStart to
    ''' FieldEnd; FieldStart 0 means none.
    ''' </summary>
    Public Sub ScanTemplate()
        Dim fld As DseField
        Dim intColLeft As Integer, intRowTop As Integer
        Dim intColRight As Integer, intRowBottom As Integer
        Dim intRow As Integer, intCol As Integer
        Dim intFieldID As Integer
        Dim secXFirst As DseSection = Nothing
        Dim secCurrent As DseSection = Nothing
        Dim strPositionNow As String = String.Empty
        Dim boolInXSection As Boolean
        Dim strCellValue As String

        If mxlTemplate Is Nothing Then Exit Sub

        mfldFields = New DseFieldCollection
        msecSections = New DseSectionCollection
        mintColControl = 0

        'Scan the template...
        Call GetUsedArea(mxlTemplate, intColLeft, intColRight, intRowTop, intRowBottom, 500)
        intRowTop = 1

        'Check for the presense of a column control (column A)...
        strCellValue = GetCellStringValue(mxlTemplate, intRowTop, intColLeft)
        ' A control column exists only when the top-left used cell holds a field code starting
        ' with "H". That column then carries section codes and is left out of the field scan.
        If IsFieldCode(strCellValue) Then
            If Left(GetFieldCode(strCellValue), 1) = "H" Then
                mintColControl = intColLeft
                'Ignore column with control codes in it...
                intColLeft = intColLeft + 1
            End If
        End If

        'Scan each cell in left-to-right, top-to-bottom order to gather sections and fields...
        boolInXSection = False
        For intRow = intRowTop To intRowBottom
            If mintColControl > 0 Then
                strCellValue = GetCellStringValue(mxlTemplate, intRow, mintColControl)
                If IsFieldCode(strCellValue) Then
                    strCellValue = GetFieldCode(strCellValue)
                Else
                    'if not a field code, set it to the current position...
                    strCellValue = strPositionNow
                End If
                ' A blank or non-code control cell continues the current section. A different code
                ' starts a new one, and adjacent identical codes merge into one section.
                If strCellValue <> strPositionNow Then
                    'A new section starts on this row...
                    strPositionNow = strCellValue
                    secCurrent = New DseSection
                    secCurrent.Position = strPositionNow
                    secCurrent.RowStart = intRow
                    msecSections.Add(secCurrent)

                    If Left(strPositionNow, 1) = "X" Then
                        ' secXFirst is overwritten by each X section, so only the last one found
                        ' is parsed into a tree. Rows inside X sections are not scanned for
                        ' fields.
                        secXFirst = secCurrent
                        boolInXSection = True
                    Else
                        boolInXSection = False
                    End If
                End If
            End If

            If Not boolInXSection Then
                For intCol = intColLeft To intColRight
                    strCellValue = GetCellFormula(mxlTemplate, intRow, intCol)
                    If IsFieldCode(strCellValue) Then
                        fld = New DseField
                        'Get the field code/formula...
                        fld.FieldCode = GetFieldCode(strCellValue)
                        'Get the field type...
                        fld.FieldType = GetFieldCodeType(strCellValue)
                        fld.Row = intRow : fld.Col = intCol
                        mfldFields.Add(fld)
                        If mintColControl > 0 Then
                            fld.Section = secCurrent
                            If secCurrent.FieldStart = 0 Then secCurrent.FieldStart = mfldFields.Count
                            secCurrent.FieldEnd = mfldFields.Count
                        End If
                    End If
                Next
            End If
            If mintColControl > 0 Then
                ' Each scanned row extends the current section down to it.
                secCurrent.RowEnd = intRow
            End If
        Next intRow

        ' Without a control column the sections are inferred. For example, with fields on rows 2
        ' and 5 of a sheet used to row 8, rows 1-4 become "H", row 5 "D" and rows 6-8 "F". The
        ' footer then has no fields.
        If mintColControl = 0 Then
            ' With no fields either, the whole used area becomes one header pasted as is.
            If mfldFields.Count = 0 Then
                'No section controls and no fields - must be a header-only template...
                'Add the whole page as the header...
                secCurrent = New DseSection
                secCurrent.Position = "H"
                secCurrent.RowStart = intRowTop
                secCurrent.RowEnd = intRowBottom
                msecSections.Add(secCurrent)
            Else
                'No section controls but make certain assumptions...

                ' The row of the last field is the detail, 
                '   and everything below is the footer...
                intRow = mfldFields.GetFieldByOldIndex(mfldFields.Count).Row
                intFieldID = 1
                If intRow > intRowTop Then
                    'Everything above the detail row is the header...
                    secCurrent = New DseSection
                    secCurrent.Position = "H"
                    secCurrent.RowStart = intRowTop
                    secCurrent.RowEnd = intRow - 1
                    ' Header fields are those above the detail row; the loop leaves intFieldID at
                    ' the first field on the detail row.
                    If mfldFields.GetFieldByOldIndex(1).Row < intRow Then
                        'The current section starts with field 1...
                        secCurrent.FieldStart = 1
                        For intFieldID = 1 To mfldFields.Count
                            If mfldFields.GetFieldByOldIndex(intFieldID).Row < intRow Then
                                secCurrent.FieldEnd = intFieldID
                                mfldFields.GetFieldByOldIndex(intFieldID).Section = secCurrent
                            Else
                                Exit For
                            End If
                        Next
                    Else
                        intFieldID = 1
                    End If
                    msecSections.Add(secCurrent)
                End If

                'Add the detail section...
                secCurrent = New DseSection
                secCurrent.Position = "D"
                secCurrent.RowStart = intRow
                secCurrent.RowEnd = intRow
                secCurrent.FieldStart = intFieldID
                secCurrent.FieldEnd = mfldFields.Count
                msecSections.Add(secCurrent)
                'Assign all fields in this section to it...
                For intFieldID = secCurrent.FieldStart To secCurrent.FieldEnd
                    mfldFields.GetFieldByOldIndex(intFieldID).Section = secCurrent
                Next

                If intRow < intRowBottom Then
                    'And the next section is the footer...
                    secCurrent = New DseSection
                    secCurrent.Position = "F"
                    secCurrent.RowStart = intRow + 1
                    secCurrent.RowEnd = intRowBottom
                    msecSections.Add(secCurrent)
                End If
            End If
        End If

        If secXFirst IsNot Nothing Then
            'Scan the X section...
            ScanXSection(secXFirst, intColLeft, intColRight)
        End If

        mboolTemplateScanned = True
    End Sub
    ''' <summary>
    ''' Builds a tree from the rows after the X section's first row. In each row the first non-blank
    ''' cell gives the node name, the cell to its right the value, and its column the depth. A blank
    ''' row ends the parse.
    ''' </summary>
    Private Sub ScanXSection(ByRef dseXSection As DseSection, ByRef intColLeft As Integer, ByRef intColRight As Integer)
        Dim intRow As Integer
        Dim intCol As Integer, intNestedCol As Integer
        Dim intLastColNest As Integer
        Dim strCellValue As String
        Dim strName As String = String.Empty
        Dim strValue As String = String.Empty
        Dim nodLast As New DseXNode
        Dim nodNew As DseXNode
        Dim intNest As Integer

        nodLast.Name = dseXSection.Position
        dseXSection.Root = nodLast
        ' Depth starts at column 1, so top-level entries belong one column to its right.
        intLastColNest = 1
        For intRow = dseXSection.RowStart + 1 To dseXSection.RowEnd
            'Go through the current row until you get a value or reach the far-right column...
            intNestedCol = 0
            For intCol = intColLeft To intColRight
                strCellValue = GetCellStringValue(mxlTemplate, intRow, intCol)
                If strCellValue <> "" Then
                    strName = strCellValue
                    strValue = GetCellStringValue(mxlTemplate, intRow, intCol + 1)
                    intNestedCol = intCol
                    Exit For
                End If
            Next
            If intNestedCol = 0 Then
                'Empty row - end of section...
                Exit Sub
            End If
            nodNew = New DseXNode
            nodNew.Name = strName
            nodNew.Value = strValue

            ' One column right of the previous node makes a child, the same column a sibling, and
            ' a column further left climbs back up. Moving from column 4 to 3 climbs two parents,
            ' to the column-2 node, and the new node joins its children.
            If intNestedCol = intLastColNest + 1 Then
                'First child node or new child under last node...
                nodLast.Children = New DseXNodeCollection
                nodLast.Children.Add(nodNew)
                nodNew.Parent = nodLast
            ElseIf intNestedCol = intLastColNest Then
                'Same level as the last node...
                nodLast.Parent.Children.Add(nodNew)
                nodNew.Parent = nodLast.Parent
            ElseIf intNestedCol < intLastColNest Then
                'Child node - move to the appropriate parent node before adding...
                For intNest = 1 To intLastColNest - intNestedCol + 1
                    nodLast = nodLast.Parent
                Next
                nodLast.Children.Add(nodNew)
                nodNew.Parent = nodLast
            Else
                'Something fishy going on - bad parse state...
                dseXSection.Root.Value = "Error on line " & intRow
                Exit For
            End If
            nodLast = nodNew
            intLastColNest = intNestedCol
        Next
        nodLast = Nothing
        nodNew = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Builds the report workbook from a copy of the template sheet. It walks the sections in
    ''' order, pasting headers and footers once per pass and the detail once per record. Returns the
    ''' report workbook, or Nothing when the template cannot be opened or the user aborts.
    ''' </summary>
    Public Function RunReport(ByRef intModeFlags As DseReportFlags) As excel.Workbook
        Dim xlBookReport As excel.Workbook
        Dim xlApp As excel.Application
        Dim xlBookTemplate As excel.Workbook = Nothing
        Dim xlBookOutput As excel.Workbook = Nothing
        Dim boolNewData As Boolean
        Dim boolDone As Boolean
        Dim boolGroupBreak As Boolean
        Dim strGroupValue As String
        Dim boolAbort As Boolean
        Dim xlRangeTemp As excel.Range
        Dim intGroupBreakRow(300) As Integer
        Dim intNumGroupBreaks As Integer
        Dim boolOnePageBreakAtATime As Boolean
        Dim dseDetail As DseSection = Nothing
        Dim fld As DseField
        Dim fldGroupControl As DseField
        Dim secFooter As DseSection
        Dim boolGrandTotal As Boolean
        Dim secDetail As DseSection
        Dim xlCalcMode As excel.XlCalculation
        Dim strUseFormulaHint As String
        Dim exRun As Exception = Nothing

        Cursor.Current = Cursors.WaitCursor

        'Update the progress bar...
        If (intModeFlags And DseReportFlags.ShowProgressBar) > 0 Then
            mboolShowProgress = True
            mfrmProgress = New SwDseProgressForm
            mfrmProgress.Show()
            mfrmProgress.Reset()
            ' For a Recordset this walks every record and returns to the first.
            mfrmProgress.Max = DataNumRecords()
            mfrmProgress.Value = 0
            System.Windows.Forms.Application.DoEvents()
        Else
            mboolShowProgress = False
        End If

        'Was a report template/workbook passed to use?
        If mxlTemplate Is Nothing Then
            'No - create one...
            'Create a new application reference and start Excel...
            xlApp = New excel.Application

            'Load the template file...
            Try
                xlBookTemplate = xlApp.Workbooks.Open(mstrTemplateFileName)
            Catch exErr As Exception
                Cursor.Current = Cursors.Default
                MsgBox("Unable to load report template """ & mstrTemplateFileName & """:" & exErr.Message)
                xlApp.Quit()
                If mboolShowProgress Then mfrmProgress.Close()
                Return Nothing
            End Try
            ' A template opened here is closed again at FinishReport without prompts; a
            ' caller-supplied template is left open.
            mxlTemplate = SwExcel.Workbook.GetActiveWorksheet(xlBookTemplate)

            'Flag on exit that I need to dispose of the template...
            boolNewData = True

            'Scan the dse template...
            ScanTemplate()

        Else
            'Use the template sheet's current application...
            xlApp = mxlTemplate.Application
        End If

        'Suspend Excel calculation...
        xlCalcMode = xlApp.Calculation
        ' Calculation stays manual while the report is written and is restored at FinishReport, on
        ' the abort path as well.
        xlApp.Calculation = excel.XlCalculation.xlCalculationManual
        Try

        'Raise the AfterTemplateLoaded event to allow manipulation or copying of the template...
        RaiseEvent AfterTemplateLoaded(Me, New EventArgs)

        'Map each field to its column in the data array...
        If mintDataPtr > 0 Then
            ' Only array data needs field-to-column mapping; DataTable, DataView and Recordset
            ' look fields up by name.
            For Each fld In mfldFields
                fld.FieldCodeCol = DataFieldCol(fld.FieldCode)
            Next
        End If

        'If grouping is being used, get the first group control...
        fldGroupControl = msecSections(0).GroupField
        If fldGroupControl IsNot Nothing Then
            'Update the first field value also...
            fldGroupControl.FieldCodeCol = DataFieldCol(fldGroupControl.FieldCode)
            fldGroupControl.Value = DataFieldValue(fldGroupControl)
        End If

        'Check if grandtotals are being used...
        secFooter = Me("F")
        If secFooter IsNot Nothing Then
            If secFooter.GrandTotal <> "" Then
                boolGrandTotal = True
            End If
        End If

        'Copy the template sheet into a new workbook...
        mxlTemplate.Copy()
        'The new workbook is the last one opened...
        xlBookReport = xlApp.Workbooks.Item(xlApp.Workbooks.Count)

        'Save the target worksheet object...
        mxlReport = SwExcel.Workbook.GetActiveWorksheet(xlBookReport)
        'and clear it out in case there is something troublesome on it already...
        mxlReport.UsedRange.Rows.Delete()

        'Now will need to clear out any object from the dummy sheet, otherwise when pasting everything in....
        Try
            ' The copied sheet keeps the template's page setup but its rows and shapes are
            ' removed, so only pasted sections reach the report. Errors from this clean-up are
            ' ignored.
            mxlReport.Shapes.SelectAll()
            SelectionCut(mxlReport)
        Catch ex As Exception

        End Try

        'Copy and paste across all code objects...
        CopyAllCodeModules(CType(mxlTemplate.Parent, excel.Workbook), xlBookReport)

        ' mintRowDest is the next free 1-based report row; every pasted section advances it by its
        ' row count.
        mintRowDest = 1
        ' Each pass emits every section in order. A group break sets boolDone back to False so the
        ' next group gets its own pass; without a break the loop runs once.
        While Not boolDone
            'Assume this pass finishes the report...
            boolDone = True

            For Each secDetail In msecSections
                'Copy the section's template rows...
                GetRangeOfRows(mxlTemplate, secDetail.RowStart, secDetail.RowEnd).Copy()
                ' Sections are dispatched on the first word of Position, so "GH Region" is handled
                ' as "GH".
                Select Case StrLeftBeforeString(secDetail.Position, " ", secDetail.Position)
                    Case "H", "GH", "F"
                        ' Only the page header is skipped on later passes in single-sheet mode;
                        ' group headers and footers repeat for every group.
                        If Left(secDetail.Position, 1) = "H" And boolOnePageBreakAtATime Then
                            'Skip over this one if already done the page header...
                        Else
                            'Paste it into the destination sheet...
                            mxlReport.Activate()
                            GetRangeOfRows(mxlReport, mintRowDest, mintRowDest + secDetail.RowCount - 1).Select()
                            mxlReport.Paste()
                            'Fill in all fields in the section...
                            FillInFields(mxlReport, secDetail, mintRowDest - secDetail.RowStart, dseDetail)
                            RaiseEvent AfterHeaderSectionGenerate(Me, New DseReportRunReportEventArgs(mintRowDest, secDetail))

                            'Repeat the section's rows at the top of each printed page...
                            If secDetail.RepeatOnPage Then
                                ' Print title rows are set as text like "12:13"; a later repeating
                                ' section overrides an earlier one.
                                strUseFormulaHint = mintRowDest.ToString & ":" & (mintRowDest + secDetail.RowCount - 1).ToString
                                mxlReport.PageSetup.PrintTitleRows = strUseFormulaHint
                            End If
                            If Left(secDetail.Position, 1) = "F" Then
                                ' Records each footer's output start row for the grand total.
                                ' Index 0 is unused and the array grows as more footers are
                                ' recorded.
                                intNumGroupBreaks = intNumGroupBreaks + 1
                                If intNumGroupBreaks > UBound(intGroupBreakRow) Then
                                    ReDim Preserve intGroupBreakRow(intNumGroupBreaks)
                                End If
                                intGroupBreakRow(intNumGroupBreaks) = mintRowDest
                            End If
                            mintRowDest = mintRowDest + secDetail.RowCount
                        End If

                    Case "D"
                        'Set up the detail...
                        'Do while not end of file and no group break (if grouping)...
                        'Set here so the value is available to event handlers...
                        secDetail.OutputRowStart = mintRowDest
                        secDetail.OutputRecordCount = 0

                        dseDetail = secDetail
                        Dim onDetailArgs As New DseReportRunReportEventArgs(mintRowDest, secDetail)
                        RaiseEvent OnDetailSectionGenerate(Me, onDetailArgs)
                        ' A handler that sets WasHandled replaces the built-in record loop, and
                        ' the data cursor is then not advanced. It can emit rows through
                        ' CopyAndPasteTemplateSection, FillInFieldValues and MovePastSection,
                        ' which all work at the current destination row.
                        If onDetailArgs.WasHandled = False Then
                            'And paste all subequent rows in based on the data values...
                            boolGroupBreak = False
                            While Not (DataEOF() Or boolGroupBreak)
                                'Paste the detail rows...
                                GetRangeOfRows(mxlReport, mintRowDest, mintRowDest + secDetail.RowCount - 1).Select()
                                mxlReport.Paste()
                                'Fill in values...
                                FillInFields(mxlReport, secDetail, mintRowDest - secDetail.RowStart, dseDetail)
                                secDetail.OutputRecordCount = secDetail.OutputRecordCount + 1
                                mintRowDest = mintRowDest + secDetail.RowCount
                                'Move to the next record in the data source...
                                DataMoveNext()
                                'Then check is the record is next outside a groupbreak...
                                If fldGroupControl IsNot Nothing Then
                                    ' In "sheets" mode the sheet is named after the group value of
                                    ' the record just written, before that value is replaced by
                                    ' the next record's.
                                    If msecSections(0).GroupOn = "sheets" Then
                                        'We have started a new sheet...
                                        SetWorksheetName(mxlReport, fldGroupControl.Value)
                                    End If
                                    If Not DataEOF() Then
                                        strGroupValue = DataFieldValue(fldGroupControl)
                                        ' Group values compare trimmed and case-insensitive, so
                                        ' "North " and "north" stay in one group.
                                        If Trim(LCase(strGroupValue)) <> Trim(LCase(fldGroupControl.Value)) Then
                                            boolGroupBreak = True
                                        End If
                                        fldGroupControl.Value = strGroupValue
                                    End If
                                End If

                                ' DoEvents lets the progress form register its Abort click.
                                ' Aborting jumps straight to cleanup, skipping grand totals and
                                ' the control-column delete.
                                System.Windows.Forms.Application.DoEvents()
                                'Am I aborting?...
                                If mboolShowProgress Then
                                    If mfrmProgress.Abort Then
                                        boolDone = True
                                        boolAbort = True
                                        GoTo FinishReport
                                    End If
                                End If
                            End While
                        End If

                        If LCase(secDetail.Filter) = "auto" Then
                            'Do filtering...
                            xlRangeTemp = GetRange(mxlReport, secDetail.OutputRowStart - 1, mfldFields.GetFieldByOldIndex(secDetail.FieldStart).Col, secDetail.OutputRowStart - 1, mfldFields.GetFieldByOldIndex(secDetail.FieldEnd).Col)
                            Try
                                ' The filter runs through a macro added to the report's
                                ' ThisWorkbook and called by name. Any failure is ignored and the
                                ' report continues unfiltered.
                                AddProcedure(xlBookReport, "ThisWorkbook", "AutoFilterTheSelection", "Sub AutoFilterTheSelection()" & vbCr & "Call Selection.AutoFilter()" & vbCr & "End Sub")
                                xlRangeTemp.Select()
                                xlApp.Run("ThisWorkbook.AutoFilterTheSelection")
                            Catch ex As Exception

                            End Try
                        End If

                    Case "X"
                        'Do nothing - must be the data, not the display...

                    Case "T"

                End Select
            Next

            If boolGroupBreak Then
                ' In "sheets" mode the finished sheet loses its control column. A fresh copy of
                ' the template is inserted after it for the next group, and writing restarts at
                ' row 1.
                If msecSections(0).GroupOn = "sheets" Then
                    If mintColControl > 0 Then
                        GetColumn(mxlReport, mintColControl).Delete()
                    End If
                    GetCellAsRange(mxlReport, 1, 1).Select()
                    mxlTemplate.Copy(, mxlReport)
                    'After the copy with the sheets option, the new sheet is the active one...
                    mxlReport = SwExcel.Application.GetActiveWorksheet(xlApp)
                    ' and clear it out in case there is something trublesome on it already...
                    mxlReport.UsedRange.Rows.Delete()
                    'Now remove ALL lingering objects from physical worksheet...
                    Try
                        mxlReport.Shapes.SelectAll()
                        GetSelection(xlApp).Cut()
                    Catch ex As Exception

                    End Try
                    mintRowDest = 1
                Else
                    'Single output sheet - don't repeat the page header...
                    boolOnePageBreakAtATime = True
                End If
                boolDone = False
            End If

            System.Windows.Forms.Application.DoEvents()
            'Am I aborting?...
            If mboolShowProgress Then
                If mfrmProgress.Abort Then
                    boolDone = True
                    boolAbort = True
                    GoTo FinishReport
                End If
            End If
        End While

        ' The grand total pastes the "F" section once more below everything and sums the recorded
        ' footers.
        If boolGrandTotal Then
            secDetail = Me("F")
            GetRangeOfRows(mxlTemplate, secDetail.RowStart, secDetail.RowEnd).Copy()
            mxlReport.Activate()
            GetRangeOfRows(mxlReport, mintRowDest, mintRowDest + secDetail.RowCount - 1).Select()
            mxlReport.Paste()
            FillInGrandTotalFields(mxlReport, secDetail, mintRowDest - secDetail.RowStart, intGroupBreakRow, intNumGroupBreaks)
        End If

        'Get rid of the column with the group break control codes in it....
        If mintColControl > 0 Then
            ' The control column is deleted only after all formulas are written; Excel shifts
            ' formula references across the deleted column.
            GetColumn(mxlReport, mintColControl).Delete()
        End If
        GetCellAsRange(mxlReport, 1, 1).Select()
        Catch exRunErr As Exception
            ' An error quits Excel only when this run started it; a caller's instance stays open.
            exRun = exRunErr
            boolAbort = boolNewData
        End Try

FinishReport:
        'Dispose of the template...
        xlApp.Calculation = xlCalcMode
        If boolNewData Then
            SetDisplayAlerts(xlApp, False)
            xlBookTemplate.Close()
            mxlTemplate = Nothing
            SetDisplayAlerts(xlApp, True)
        End If

        'Kill the form and progress dialog...
        If mboolShowProgress Then mfrmProgress.Close()

        'If the user aborted the function, kill the application and return...
        If boolAbort Then
            ' Aborting quits the whole Excel instance without prompts. This discards the report,
            ' and when the template was supplied by the caller, closes that application too.
            SetDisplayAlerts(xlApp, False)
            xlApp.Quit()
            KillAllDeadInstances()
        ElseIf exRun Is Nothing Then
            ' Only stand-alone runs make Excel visible; otherwise visibility is left as it was.
            If (intModeFlags And DseReportFlags.StandAloneReport) = DseReportFlags.StandAloneReport Then
                xlApp.Visible = True
            End If
            xlBookOutput = xlBookReport
        End If

        mxlReport = Nothing
        xlBookReport = Nothing
        xlBookTemplate = Nothing
        xlApp = Nothing
        dseDetail = Nothing
        fldGroupControl = Nothing
        fld = Nothing
        secDetail = Nothing

        Cursor.Current = Cursors.Default

        If exRun IsNot Nothing Then Throw exRun
        Return xlBookOutput
    End Function

    ''' <summary>
    ''' Copies standard modules, class modules and forms (component types 1 to 3) from the template
    ''' workbook into the report. Each goes through a temporary file in the template's folder.
    ''' Document modules such as ThisWorkbook are not copied. Any error jumps to the end, so later
    ''' modules are skipped silently while ones already imported stay.
    ''' </summary>
    Private Sub CopyAllCodeModules(xlBookSource As excel.Workbook, xlBookDest As excel.Workbook)
        On Error GoTo L0
        Dim vbc As Microsoft.Vbe.Interop.VBComponent
        Dim vbcs As Microsoft.Vbe.Interop.VBComponents

        Const TEMP_FILENAME As String = "code.tmp"

        FileDelete(xlBookSource.Path & "\" & TEMP_FILENAME, False, "")
        'Get the VBComponents object...
        vbcs = xlBookSource.VBProject.VBComponents

        'Cycle through each module in the source and "push" it across to the report...
        For Each vbc In vbcs
            If vbc.Type <= 3 Then
                'Export the code...
                vbc.Export(xlBookSource.Path & "\" & TEMP_FILENAME)
                'Import the code...
                xlBookDest.VBProject.VBComponents.Import(xlBookSource.Path & "\" & TEMP_FILENAME)
                'Now delete it...
                FileDelete(xlBookSource.Path & "\" & TEMP_FILENAME, False, "")
            End If
        Next

L0:
    End Sub
    ''' <summary>
    ''' Fills one pasted section. intRowOffset turns template rows into output rows. Aggregates are
    ''' written only in footer sections once a detail has run.
    ''' </summary>
    Private Sub FillInFields(ByRef xlReport As excel.Worksheet, ByRef sec As DseSection, ByRef intRowOffset As Integer, ByRef secDetail As DseSection)
        Dim fld As DseField
        Dim intFieldId As Integer
        Dim strValue As String

        ' FieldStart 0 marks a section without fields.
        If sec.FieldStart = 0 Then Exit Sub

        For intFieldId = sec.FieldStart To sec.FieldEnd
            'Get the field...
            fld = mfldFields.GetFieldByOldIndex(intFieldId)
            'Now do an action based on the field type...
            Select Case fld.FieldType
                Case DseFieldType.DatabaseField
                    'Get the data value...
                    strValue = DataFieldValue(fld)
                    'And put it in place...
                    SetCellValue(xlReport, fld.Row + intRowOffset, fld.Col, strValue)

                Case DseFieldType.AggregateFormula
                    If Left(sec.Position, 1) = "F" And secDetail IsNot Nothing Then
                        strValue = CreateAggregateFormula(xlReport, fld, secDetail)
                        If strValue <> "" Then
                            SetCellFormula(xlReport, fld.Row + intRowOffset, fld.Col, strValue)
                        End If
                    End If

            End Select
        Next
        fld = Nothing
    End Sub
    ''' <summary>
    ''' Database fields are left as pasted. Each aggregate becomes a sum of the same column at every
    ''' recorded footer's first row. For example, footers at rows 10 and 25 in column D give
    ''' =D10+D25, which lines up with subtotals placed on a footer's first row.
    ''' </summary>
    Private Sub FillInGrandTotalFields(ByRef xlReport As excel.Worksheet, ByRef sec As DseSection, ByRef intRowOffset As Integer, ByRef intFooterStartRows() As Integer, ByRef intNumGroups As Integer)
        Dim fld As DseField
        Dim intFieldId As Integer
        Dim strFormula As String
        Dim intGroup As Integer

        If sec.FieldStart = 0 Then Exit Sub

        For intFieldId = sec.FieldStart To sec.FieldEnd
            'Get the field...
            fld = mfldFields.GetFieldByOldIndex(intFieldId)
            'Now do an action based on the field type...
            Select Case fld.FieldType
                Case DseFieldType.DatabaseField
                    'Ignore data values...

                Case DseFieldType.AggregateFormula
                    'Do the aggregation...
                    strFormula = "="
                    For intGroup = 1 To intNumGroups
                        strFormula = strFormula & GetColumnName(fld.Col) & intFooterStartRows(intGroup)
                        If intGroup <> intNumGroups Then strFormula = strFormula & "+"
                    Next
                    SetCellFormula(xlReport, fld.Row + intRowOffset, fld.Col, strFormula)
            End Select
        Next
        fld = Nothing
    End Sub
    Private Function CreateAggregateFormula(ByRef xlReport As excel.Worksheet, ByRef fld As DseField, ByRef secDetail As DseSection) As String
        Dim str As String
        Dim intLeftPtr As Integer, intRightPtr As Integer
        Dim strTemp As String
        Dim strLeft As String, strRight As String
        Dim intRow As Integer, intCol As Integer
        Dim intOffset As Integer
        Dim intNumRowsPerDetailLine As Integer
        Dim intRecord As Integer
        Dim xlAnswer As Object

        'Use the old FF style aggregate formatting...
        'FORMAT: =AGG(A1:A4)
        str = fld.FieldCode
        ' Expects text around AGG(range), e.g. =SUM(AGG(D5)): strLeft is "=SUM(", the range text
        ' is "D5" and strRight is ")". Only the first AGG( and the first ) after it are used.
        ' Without either, "" is returned and the cell keeps its pasted template content.
        intLeftPtr = InStr(UCase(str), "AGG(")
        If intLeftPtr = 0 Then
            CreateAggregateFormula = ""
            Exit Function
        End If
        strLeft = Left(str, intLeftPtr - 1)
        intLeftPtr = intLeftPtr + 4
        intRightPtr = InStr(intLeftPtr, str, ")")
        If intRightPtr = 0 Then
            CreateAggregateFormula = ""
            Exit Function
        End If
        strRight = Mid(str, intRightPtr + 1)
        strTemp = Mid(str, intLeftPtr, intRightPtr - intLeftPtr)
        ' Resolving the A1 text and reading it back in R1C1 form gives numeric template row and
        ' column, e.g. D5 becomes R5C4.
        strTemp = xlReport.Range(strTemp).Address(, , excel.XlReferenceStyle.xlR1C1)

        ParseR1C1(strTemp, intRow, intCol)

        'Check that the aggregate formula is referencing a cell on the detail line...
        If intRow < secDetail.RowStart Or intRow > secDetail.RowEnd Then
            CreateAggregateFormula = ""
            Exit Function
        End If

        ' intOffset is the 1-based row of the referenced cell inside one detail block. For
        ' example, detail rows 5-6 with AGG(D6) give offset 2 and a block height of 2.
        intOffset = intRow - secDetail.RowStart + 1
        intNumRowsPerDetailLine = secDetail.RowEnd - secDetail.RowStart + 1
        If intNumRowsPerDetailLine = 1 Then
            If secDetail.OutputRecordCount = 0 Then Return ""
            ' A one-row detail aggregates a single contiguous column range. For example, output
            ' from row 12 with 3 records and AGG(D5) becomes D12:D14.
            strTemp = xlReport.Range(xlReport.Cells(secDetail.OutputRowStart, intCol), xlReport.Cells(secDetail.OutputRowStart + secDetail.OutputRecordCount - 1, intCol)).Address(False, False)
        Else
            ' With more than 30 records the whole output block is referenced instead. Every row of
            ' every detail block in that column is then included, not only the referenced row.
            strTemp = ""
            'NOTE: col is ok, just need to change row...
            If secDetail.OutputRecordCount <= 30 Then
                'Organised as a comma delimited list...
                For intRecord = 0 To secDetail.OutputRecordCount - 1
                    ' Record r's copy of the cell is at OutputRowStart + r * rows per block +
                    ' offset - 1. With output from row 12, blocks of 2 rows and offset 2, three
                    ' records give D13,D15,D17.
                    xlAnswer = xlReport.Cells(secDetail.OutputRowStart + intRecord * intNumRowsPerDetailLine + intOffset - 1, intCol)
                    strTemp = strTemp & xlReport.Range(xlAnswer, xlAnswer).Address(False, False)
                    If intRecord <> secDetail.OutputRecordCount - 1 Then
                        strTemp = strTemp & ","
                    End If
                Next
            Else
                'In a contiguous block...
                strTemp = xlReport.Range(xlReport.Cells(secDetail.OutputRowStart, intCol), xlReport.Cells(secDetail.OutputRowStart + secDetail.OutputRecordCount * intNumRowsPerDetailLine - 1, intCol)).Address(False, False)
            End If
        End If
        CreateAggregateFormula = strLeft & strTemp & strRight
    End Function

    Public Function CopyAndPasteTemplateSection(strSectionName As String) As DseSection
        Dim sec As DseSection

        'Get a reference for the template section...
        sec = Me(strSectionName)
        'and call the next routine...
        If sec Is Nothing Then
            CopyAndPasteTemplateSection = Nothing
        Else
            CopyAndPasteTemplateSection = CopyAndPasteTemplateSection(sec)
        End If
    End Function
    ''' <summary>
    ''' Pastes at mintRowDest without advancing it. Fill or autofit next, then call MovePastSection.
    ''' </summary>
    Public Function CopyAndPasteTemplateSection(sec As DseSection) As DseSection
        'Copy the requested section from the template and paste it to the current location in the
        '   report, left as active, ready for fields to populate it from code with...
        GetRangeOfRows(mxlTemplate, sec.RowStart, sec.RowEnd).Copy()
        mxlReport.Activate()
        GetRangeOfRows(mxlReport, mintRowDest, mintRowDest + sec.RowCount - 1).Select()
        mxlReport.Paste()
        CopyAndPasteTemplateSection = sec
    End Function
    ''' <summary>
    ''' Values come from the DataRow by field code, "" when missing. A collValues entry with the
    ''' same key overrides it, and a missing key keeps the DataRow value. Aggregate fields are
    ''' skipped.
    ''' </summary>
    Public Sub FillInFieldValues(sec As DseSection, drValues As DataRow, Optional collValues As Collection = Nothing)
        Dim fld As DseField
        Dim intFieldId As Integer
        Dim strValue As String

        If sec.FieldStart = 0 Then Exit Sub

        For intFieldId = sec.FieldStart To sec.FieldEnd
            'Get the field...
            fld = mfldFields.GetFieldByOldIndex(intFieldId)
            'Now do an action based on the field type...
            Select Case fld.FieldType
                Case DseFieldType.DatabaseField
                    'Get the data value...
                    strValue = GetStringValue(drValues, fld.FieldCode, "", "")
                    If collValues IsNot Nothing Then
                        Try
                            strValue = CStr(collValues(fld.FieldCode))
                        Catch
                        End Try
                    End If

                    'And put it in place...
                    SetCellValue(mxlReport, fld.Row + (mintRowDest - sec.RowStart), fld.Col, strValue)

                Case DseFieldType.AggregateFormula
            End Select
        Next
    End Sub
    Public Sub MovePastSection(ByVal sec As DseSection)
        mintRowDest += sec.RowCount
    End Sub

    ''' <summary>
    ''' Works on the rows at mintRowDest, so call before MovePastSection.
    ''' </summary>
    Public Sub AutofitRowHeights(sec As DseSection)
        ' Autofits the row heights on the specified section...
        mxlReport.Activate()
        GetRangeOfRows(mxlReport, mintRowDest, mintRowDest + sec.RowCount - 1).EntireRow.AutoFit()
    End Sub
    ''' <summary>
    ''' RunReport replaces the form when progress is shown, so take this after the run starts, e.g.
    ''' from an event handler.
    ''' </summary>
    Public Function ProgressBar() As ProgressBar
        If mfrmProgress IsNot Nothing Then
            Return mfrmProgress.pbReport
        Else
            Return Nothing
        End If
    End Function

    Private Function DataArrayFieldValue(ByRef fld As DseField) As String
        If mintDataPtr = 0 Then
            Return ""
        ElseIf fld.FieldCodeCol = 0 Then
            Return ""
        Else
            Return mstrData(mintDataPtr, fld.FieldCodeCol)
        End If
    End Function
    ''' <summary>
    ''' Reads a field of the current record from the first source set, in the order DataView,
    ''' DataTable, Recordset. If nothing could be read, DataExtraValues is tried by exact field
    ''' code, then the data array.
    ''' </summary>
    Private Function DataFieldValue(ByRef fld As DseField) As String
        Dim strKeepFieldName As String = String.Empty
        Dim boolReadOK As Boolean

        If DataEOF() Then
            'No current record - fall back to the extra values below...
        Else
            'Attempt to get the data value...
            'GetStringValue uses a default that isn't expected in the actual data...
            If mdvDataView IsNot Nothing Then
                ' The sentinel default separates a missing column from a real empty value, so only
                ' a missing column falls back.
                strKeepFieldName = GetStringValue(mdvDataView(mintDataViewRow).Row, fld.FieldCode, "", "!$~^@")
                If strKeepFieldName = "!$~^@" Then
                    strKeepFieldName = ""
                Else
                    boolReadOK = True
                End If
            ElseIf mdtDataTable IsNot Nothing Then
                strKeepFieldName = GetStringValue(mdtDataTable.Rows(mintDataTableRow), fld.FieldCode, "", "!$~^@")
                If strKeepFieldName = "!$~^@" Then
                    strKeepFieldName = ""
                Else
                    boolReadOK = True
                End If
            ElseIf mrsData IsNot Nothing Then ' recordset...
                DataFieldValue = ""
                On Error Resume Next
                strKeepFieldName = mrsData.Fields(fld.FieldCode).Value
                If Err.Number = 0 Then boolReadOK = True
                On Error GoTo 0
            End If
        End If

        'If it's not got a value, check if it's because of missing column data...  If so, use the default...
        If Not boolReadOK Then
            If Me.DataExtraValues.ContainsKey(fld.FieldCode) Then
                strKeepFieldName = Me.DataExtraValues(fld.FieldCode)
            Else
                strKeepFieldName = DataArrayFieldValue(fld)
            End If
        Else
            'Query returned a value - check if EOF...
            If DataEOF() Then
                DataFieldValue = "<?EOF?>"
                Exit Function
            End If
        End If

        'Just return what we got...
        DataFieldValue = strKeepFieldName
    End Function
    ''' <summary>
    ''' Keep this source order identical in DataEOF, DataMoveNext and DataNumRecords so they work on
    ''' the same source.
    ''' </summary>
    Private Function DataEOF() As Boolean
        If mdvDataView IsNot Nothing Then
            Return mintDataViewRow = mdvDataView.Count
        ElseIf mdtDataTable IsNot Nothing Then
            Return mintDataTableRow = mdtDataTable.Rows.Count
        ElseIf mrsData IsNot Nothing Then
            Return mrsData.EOF
        Else
            If mintDataPtr = 0 Then
                Return True
            Else
                ' The array is exhausted once the pointer passes the last record row.
                Return mintDataPtr > UBound(mstrData, 1)
            End If
        End If
    End Function
    ''' <summary>
    ''' No-op at end of data; each real move advances the progress bar by one.
    ''' </summary>
    Private Sub DataMoveNext()
        If DataEOF() Then Exit Sub
        If mdvDataView IsNot Nothing Then
            mintDataViewRow += 1
        ElseIf mdtDataTable IsNot Nothing Then
            mintDataTableRow += 1
        ElseIf mrsData IsNot Nothing Then
            mrsData.MoveNext()
        Else
            If mintDataPtr > 0 Then
                mintDataPtr = mintDataPtr + 1
            End If
        End If
        If mboolShowProgress Then mfrmProgress.Value += 1
    End Sub
    Private Function DataNumRecords() As Integer
        Dim intEstimatedRecords As Integer

        If mdvDataView IsNot Nothing Then
            Return mdvDataView.Count
        ElseIf mdtDataTable IsNot Nothing Then
            Return mdtDataTable.Rows.Count
        ElseIf mrsData IsNot Nothing Then
            If mrsData.BOF = True And mrsData.EOF = True Then
                DataNumRecords = 0
                Exit Function
            Else
                mrsData.MoveFirst()
                Do While Not mrsData.EOF
                    intEstimatedRecords = intEstimatedRecords + 1
                    mrsData.MoveNext()
                Loop
                mrsData.MoveFirst()
                Return intEstimatedRecords
            End If
        ElseIf mstrData IsNot Nothing Then
            ' Row 0 holds names, so UBound equals the record count.
            Return UBound(mstrData, 1)
        Else
            ' With no data source the progress maximum falls back to a fixed value.
            Return 10000
        End If
    End Function
    ''' <summary>
    ''' Case-insensitive match against row 0; 0 when absent, which makes the field read as "".
    ''' </summary>
    Private Function DataFieldCol(ByRef strFieldCode As String) As Integer
        Dim intCol As Integer

        If mintDataPtr = 0 Then
            Return 0
        Else
            For intCol = 1 To UBound(mstrData, 2)
                If LCase(mstrData(0, intCol)) = LCase(strFieldCode) Then Return intCol
            Next
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Reads values back from a report sheet into the detail fields. Record N is read from row
    ''' RowStart + N - 1 for every field, so detail row 4 and record 3 give row 6. Columns shift
    ''' left by one when a control column exists, matching its deletion.
    ''' </summary>
    Public Sub GetRowData(ByRef xlReport As excel.Worksheet, ByRef intRecord As Integer)
        'Just pulls the values from a row into the fields, nothing else change...
        Dim secDetail As DseSection
        Dim fld As DseField
        Dim intFieldID As Integer
        Dim intReportRow As Integer, intReportCol As Integer
        Dim strValue As String

        secDetail = msecSections.FindByPosition("D")
        intReportRow = secDetail.RowStart + intRecord - 1
        'Now go through all the fields in the section and get the values...
        For intFieldID = secDetail.FieldStart To secDetail.FieldEnd
            'Get the field...
            fld = mfldFields.GetFieldByOldIndex(intFieldID)
            'Get the column...
            intReportCol = fld.Col - CInt(IIf(mintColControl > 0, 1, 0))
            'Get the value from the cell...
            strValue = GetCellStringValue(xlReport, intReportRow, intReportCol)
            'And put it in the field...
            fld.Value = strValue
        Next
    End Sub
End Class
End Namespace
