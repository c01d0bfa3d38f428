' Builds a spreadsheet report with FlexCel by copying the row blocks of a template sheet and
' filling their field cells from a DataTable. RunReport loads the template, and ScanTemplate turns
' it into sections and fields. RunReport then picks the record table, either by SQL built from the
' X section or from the data sources, and prepares the output sheet. WriteReport copies each
' section, fills its fields and moves the record cursor, recording where the detail rows landed so
' that footer aggregate formulas can point at them. ScanTemplate must run before writing, because
' sections refer to fields by their 1-based position in mfldFields.
Imports System.Drawing
Imports Aldenor.Office
Imports Aldenor.Office.DseReports
Imports Aldenor.Reports
Imports FlexCel.Core
Imports FlexCel.XlsAdapter

Namespace Aldenor.Data

''' <summary>
''' The FlexCel version of SwDseReport: the same Dse template (control column of section codes
''' H/GH/D/F/X, &lt;Field&gt; codes and =AGG() footers) filled from named data sources, read and
''' written through XlsFile instead of Excel.
''' </summary>
Public Class SwFlexReport

    Public Property DataSources As SwReportDataSourceList
    Public Property DbConnection As SwDbConnection
    Public Property TemplateFileName As String

    ''' <summary>
    ''' Raised after the SQL record source is run. Handlers get the same DataTable instance that
    ''' then becomes the report data.
    ''' </summary>
    Public Event AfterLocalDatabaseQueryExecuted(sender As Object, e As SwReportsAfterLocalDatabaseQueryExecutedEventArgs)

    ''' <summary>
    ''' Fields in template scan order. Sections hold FieldStart/FieldEnd as 1-based positions in
    ''' this collection, which GetFieldByOldIndex resolves.
    ''' </summary>
    Private mfldFields As New DseFieldCollection
    Private msecSections As New DseSectionCollection
    ''' <summary>
    ''' IsFieldCode compares the prefix and suffix without regard to case, so "&lt;Name&gt;" and
    ''' "&lt;name&gt;" both count as codes.
    ''' </summary>
    Private mstrFieldCodePrefix As String = "<"
    Private mstrFieldCodeSuffix As String = ">"
    ''' <summary>
    ''' The template column holding section codes, or 0 when the template has none. That column is
    ''' copied with each section and deleted from each finished sheet.
    ''' </summary>
    Private mintColControl As Integer
    Private mfxlsTemplate As XlsFile
    Private mintTemplateSheet As Integer
    ''' <summary>
    ''' The width of every section copy, taken from the template sheet's column count.
    ''' </summary>
    Private mintTemplateColCount As Integer
    Private mfxlsReport As XlsFile
    Private mdtDataTable As DataTable
    ''' <summary>
    ''' A 0-based index into mdtDataTable.Rows for the current record. DataMoveNext stops it at
    ''' Rows.Count.
    ''' </summary>
    Private mintDataTableRow As Integer
    ''' <summary>
    ''' Column name to first-row value from the "_" data sources. If a later source has a column of
    ''' the same name, its value overwrites the earlier one.
    ''' </summary>
    Private ReadOnly mvarDataExtraValues As New Dictionary(Of String, String)

    Public Sub New(strTemplateFileName As String, dataSources As SwReportDataSourceList, dbConn As SwDbConnection)
        TemplateFileName = strTemplateFileName
        ' A Nothing list is replaced by an empty one so that later Find and Where calls have a
        ' list to work on.
        Me.DataSources = If(dataSources, New SwReportDataSourceList)
        DbConnection = dbConn
    End Sub

    ''' <summary>
    ''' Default property, so Me("X") and Me("D") look up sections by position. RunReport and
    ''' WriteReport check the result for Nothing before using it.
    ''' </summary>
    Default Public ReadOnly Property GetSection(strPosition As String) As DseSection
        Get
            Return msecSections.FindByPosition(strPosition)
        End Get
    End Property

    ''' <summary>
    ''' Runs the report from fxlsTemplate's active sheet, or the template file when Nothing. With
    ''' IsWorkBookReport the report replaces the active sheet of fxlsBookOutput (a copy of the
    ''' template workbook) and fxlsBookOutput is returned; otherwise a new workbook holding only
    ''' the report sheet is returned. The data are picked as in SwDseReport.
    ''' </summary>
    Public Function RunReport(intFlags As DseReportFlags, fxlsTemplate As XlsFile, fxlsBookOutput As XlsFile,
                              ByRef boolCanceled As Boolean, ByRef strError As String, Optional iconForTitleBar As Icon = Nothing) As XlsFile
        If fxlsTemplate Is Nothing Then
            fxlsTemplate = SwFlexCel.Application.OpenWorkbook(TemplateFileName, True, strError)
            If fxlsTemplate Is Nothing Then
                strError = "Unable to load report template '" & TemplateFileName & "': " & strError
                Return Nothing
            End If
        End If
        mfxlsTemplate = fxlsTemplate
        ' The template sheet is whichever sheet is active on entry; ScanTemplate and every later
        ' section copy read from it.
        mintTemplateSheet = fxlsTemplate.ActiveSheet
        ScanTemplate()

        Dim secX As DseSection = Me("X")
        Dim strSelect As String = String.Empty, strFrom As String = String.Empty, strGroup As String = String.Empty, strWhere As String = String.Empty
        ' LoadRecordsource fills the SELECT, FROM, GROUP BY and WHERE parts from the X section's
        ' node tree.
        If secX IsNot Nothing AndAlso secX.Root IsNot Nothing AndAlso secX.Root.Children IsNot Nothing Then secX.Root.LoadRecordsource(False, strSelect, strFrom, strGroup, strWhere)

        If strFrom <> String.Empty AndAlso DbConnection IsNot Nothing Then
            ' For example, strSelect "", strFrom "Orders" and strWhere "Qty>0" give "SELECT * FROM
            ' Orders WHERE Qty>0". WHERE comes before GROUP BY as SQL requires.
            Dim strSql As String = "SELECT " & If(strSelect = String.Empty, "*", strSelect) & " FROM " & strFrom &
                                   If(strWhere = String.Empty, "", " WHERE " & strWhere) & If(strGroup = String.Empty, "", " GROUP BY " & strGroup)
            Dim dt As DataTable = DbConnection.ExecuteDataTable(strSql, strError)
            ' Failure is detected through a non-empty strError, not through the returned table.
            If strError <> String.Empty Then Return Nothing
            RaiseEvent AfterLocalDatabaseQueryExecuted(Me, New SwReportsAfterLocalDatabaseQueryExecutedEventArgs With {.DataSourceName = "RecordSource", .DataTable = dt})
            mdtDataTable = dt
        Else
            Dim ds As SwReportDataSource
            ' A "DataSource" node in the X tree names the source to use.
            Dim nodeDataSource As DseXNode = If(secX Is Nothing OrElse secX.Root Is Nothing, Nothing, secX.Root.GetNodeByName("DataSource"))
            If nodeDataSource IsNot Nothing Then
                ds = DataSources.FindByDataSourceName(nodeDataSource.Value, True, True, strError, Nothing, Me("D"))
            Else
                ' Without a named source, the first source whose name does not start with "_" is
                ' taken. It is then fetched again by name, as in the named case, but with the
                ' third argument False.
                ds = DataSources.Find(Function(s) Not s.DataSourceName.StartsWith("_"))
                If ds IsNot Nothing Then ds = DataSources.FindByDataSourceName(ds.DataSourceName, True, False, strError, Nothing, Me("D"))
            End If
            If strError <> String.Empty Then Return Nothing
            ' When no source is found, mdtDataTable stays as it was. If it is Nothing, DataEOF is
            ' True from the start and detail sections write no rows.
            If ds IsNot Nothing Then mdtDataTable = ds.GetDataTable()
        End If

        ' "_" sources supply single values rather than records: only their first row is read, and
        ' empty tables are skipped.
        For Each dsExtra As SwReportDataSource In DataSources.Where(Function(s) s.DataSourceName.StartsWith("_")).ToList
            Dim dtExtra As DataTable = dsExtra.GetDataTable()
            If dtExtra Is Nothing OrElse dtExtra.Rows.Count = 0 Then Continue For
            For Each col As DataColumn In dtExtra.Columns
                mvarDataExtraValues(col.ColumnName) = SwDataRow.GetStringValue(dtExtra.Rows(0), col.ColumnName, "")
            Next
        Next

        Dim frmProgress As SwDseProgressForm = Nothing
        If (intFlags And DseReportFlags.ShowProgressBar) > 0 Then
            frmProgress = New SwDseProgressForm
            If iconForTitleBar IsNot Nothing Then frmProgress.Icon = iconForTitleBar
            frmProgress.Show()
            frmProgress.Reset()
            ' The maximum equals the record count because WriteReport advances the bar once per
            ' detail record.
            frmProgress.Max = If(mdtDataTable Is Nothing, 0, mdtDataTable.Rows.Count)
        End If

        ' The report sheet starts as the template sheet emptied, so it keeps the column widths and
        ' page setup.
        If (intFlags And DseReportFlags.IsWorkBookReport) > 0 AndAlso fxlsBookOutput IsNot Nothing Then
            mfxlsReport = fxlsBookOutput
        Else
            ' The template sheet is inserted before the blank sheet that NewFile creates.
            ' DeleteSheet removes sheets from the active one, so activating sheet 2 first drops
            ' the blank sheet and leaves the copy as the only sheet.
            mfxlsReport = New XlsFile
            mfxlsReport.NewFile(1)
            mfxlsReport.InsertAndCopySheets(mintTemplateSheet, 1, 1, mfxlsTemplate)
            mfxlsReport.ActiveSheet = 2
            mfxlsReport.DeleteSheet(1)
            mfxlsReport.ActiveSheet = 1
            mfxlsReport.SheetName = mfxlsTemplate.GetSheetName(mintTemplateSheet)
        End If
        mfxlsReport.ClearSheet()

        ' WriteReport returns False only when the user aborts from the progress form. The form is
        ' closed either way, and a canceled run returns Nothing.
        boolCanceled = Not WriteReport(frmProgress)
        If frmProgress IsNot Nothing Then frmProgress.Close()
        If boolCanceled Then Return Nothing
        Return mfxlsReport
    End Function

    ''' <summary>
    ''' Walks the sections as DseReport.RunReport does: headers and footers once per pass, the
    ''' detail once per record, a new pass (or sheet with groupon=sheets) at each group break, and
    ''' a grand-total footer at the end. False when the user aborted.
    ''' </summary>
    Private Function WriteReport(frmProgress As SwDseProgressForm) As Boolean
        ' The 1-based output row where the next section copy goes. It is reset to 1 on each new
        ' sheet.
        Dim intRowDest As Integer = 1
        Dim boolDone As Boolean
        Dim boolGroupBreak As Boolean
        ' Set after a group break that does not start a new sheet, so later passes skip sections
        ' whose position begins with "H". Group headers (GH) still repeat.
        Dim boolOnePageBreakAtATime As Boolean
        ' The first output row of every F section written, across all passes;
        ' FillInGrandTotalFields adds these rows.
        Dim intGroupBreakRow As New List(Of Integer)
        Dim secDetailRun As DseSection = Nothing
        ' The group field and the GroupOn mode are both read from the first section.
        Dim fldGroupControl As DseField = msecSections(0).GroupField

        ' Primes the group value from the first record so the first comparison has a baseline.
        If fldGroupControl IsNot Nothing Then fldGroupControl.Value = DataFieldValue(fldGroupControl)

        ' Each pass writes all sections in template order. A group break ends the detail loop
        ' early, and the outer loop runs another pass for the next group.
        While Not boolDone
            boolDone = True
            For Each sec As DseSection In msecSections
                ' Only the first word of the position is matched, for example "GH 1" gives "GH"; a
                ' position with no space is used whole. Any other code, such as X, writes nothing.
                Select Case SwString.StrLeftBeforeString(sec.Position, " ", sec.Position)
                    Case "H", "GH", "F"
                        If Left(sec.Position, 1) = "H" And boolOnePageBreakAtATime Then Continue For
                        CopySection(sec, intRowDest)
                        ' The offset maps template rows to output rows. For example, a section at
                        ' template rows 3–4 copied to output row 10 gives offset 7, so a field on
                        ' template row 4 lands on row 11.
                        FillInFields(sec, intRowDest - sec.RowStart, secDetailRun)
                        If sec.RepeatOnPage Then
                            ' Makes the section's output rows the sheet's print titles, for
                            ' example "$1:$2", so they repeat at the top of each printed page.
                            mfxlsReport.SetNamedRange(New TXlsNamedRange(TXlsNamedRange.GetInternalName(InternalNameRange.Print_Titles), mfxlsReport.ActiveSheet, 0, "$" & intRowDest & ":$" & (intRowDest + sec.RowCount - 1)))
                        End If
                        If Left(sec.Position, 1) = "F" Then intGroupBreakRow.Add(intRowDest)
                        intRowDest += sec.RowCount

                    Case "D"
                        ' Start row and count are reset on every pass, so a following footer
                        ' aggregates only this group's records.
                        sec.OutputRowStart = intRowDest
                        sec.OutputRecordCount = 0
                        secDetailRun = sec
                        boolGroupBreak = False
                        While Not (DataEOF() Or boolGroupBreak)
                            CopySection(sec, intRowDest)
                            FillInFields(sec, intRowDest - sec.RowStart, secDetailRun)
                            sec.OutputRecordCount += 1
                            intRowDest += sec.RowCount
                            ' The cursor is advanced before the group check, so the next record is
                            ' compared with the one just written.
                            DataMoveNext()
                            If frmProgress IsNot Nothing Then frmProgress.Value += 1
                            If fldGroupControl IsNot Nothing Then
                                ' The sheet is named from fldGroupControl.Value, which still holds
                                ' the value of the record just written.
                                If msecSections(0).GroupOn = "sheets" Then SwFlexCel.Worksheet.SetWorksheetName(mfxlsReport, fldGroupControl.Value)
                                If Not DataEOF() Then
                                    Dim strGroupValue As String = DataFieldValue(fldGroupControl)
                                    ' The comparison trims and ignores case, so "North " and
                                    ' "north" belong to the same group. The stored value moves to
                                    ' the next record's value either way.
                                    If Trim(LCase(strGroupValue)) <> Trim(LCase(fldGroupControl.Value)) Then boolGroupBreak = True
                                    fldGroupControl.Value = strGroupValue
                                End If
                            End If
                            If frmProgress IsNot Nothing Then
                                ' DoEvents lets the progress form handle the user's clicks. On
                                ' Abort the function returns at once, leaving the output as
                                ' written so far.
                                System.Windows.Forms.Application.DoEvents()
                                If frmProgress.Abort Then Return False
                            End If
                        End While
                End Select
            Next

            If boolGroupBreak Then
                ' With groupon=sheets, the finished sheet loses its control column, and a fresh
                ' copy of the template sheet is added after it, made active, cleared and written
                ' from row 1.
                If msecSections(0).GroupOn = "sheets" Then
                    DeleteControlColumn()
                    mfxlsReport.InsertAndCopySheets(mintTemplateSheet, mfxlsReport.ActiveSheet + 1, 1, mfxlsTemplate)
                    mfxlsReport.ActiveSheet += 1
                    mfxlsReport.ClearSheet()
                    intRowDest = 1
                Else
                    boolOnePageBreakAtATime = True
                End If
                ' Another pass is needed. A pass that ends at the last record leaves
                ' boolGroupBreak False, which ends the loop.
                boolDone = False
            End If
        End While

        Dim secFooter As DseSection = Me("F")
        ' The grand-total footer is written once, below the last pass's output, and only when its
        ' GrandTotal setting is non-empty.
        If secFooter IsNot Nothing AndAlso secFooter.GrandTotal <> "" Then
            CopySection(secFooter, intRowDest)
            FillInGrandTotalFields(secFooter, intRowDest - secFooter.RowStart, intGroupBreakRow)
        End If

        ' The control column is removed from the last sheet. Cells to its right move left.
        DeleteControlColumn()
        Return True
    End Function

    Private Sub CopySection(sec As DseSection, intRowDest As Integer)
        ' Copies the whole row block, from column 1 to the template width, with values and
        ' formats. NoneDown overwrites at intRowDest without shifting existing cells down.
        mfxlsReport.InsertAndCopyRange(New TXlsCellRange(sec.RowStart, 1, sec.RowEnd, mintTemplateColCount), intRowDest, 1, 1,
                                       TFlxInsertMode.NoneDown, TRangeCopyMode.All, mfxlsTemplate, mintTemplateSheet)
    End Sub

    Private Sub DeleteControlColumn()
        ' Math.Max keeps the row range valid on an empty sheet.
        If mintColControl > 0 Then mfxlsReport.DeleteRange(New TXlsCellRange(1, mintColControl, Math.Max(1, mfxlsReport.RowCount), mintColControl), TFlxInsertMode.ShiftColRight)
    End Sub

#Region "Template scanning"

    Private Function TemplateCellText(intRow As Integer, intCol As Integer) As String
        Dim objValue As Object = mfxlsTemplate.GetCellValue(intRow, intCol)
        ' Formula cells return their text, so "=SUM(AGG(D5))" is seen as a code rather than as a
        ' computed value.
        If TypeOf objValue Is TFormula Then Return DirectCast(objValue, TFormula).Text
        Return SwFlexCel.Cell.GetCellStringValue(mfxlsTemplate, intRow, intCol)
    End Function

    Private Function IsFieldCode(str As String) As Boolean
        If UCase(Left(str, Len(mstrFieldCodePrefix))) = UCase(mstrFieldCodePrefix) AndAlso UCase(Right(str, Len(mstrFieldCodeSuffix))) = UCase(mstrFieldCodeSuffix) Then Return True
        ' A formula counts as a field code when it contains AGG anywhere, in any case.
        Return Left(str, 1) = "=" AndAlso InStr(UCase(str), "AGG") > 0
    End Function

    Private Function GetFieldCode(str As String) As String
        ' Strips the prefix and suffix, so "<Name>" becomes "Name". A formula is returned
        ' unchanged.
        If Left(str, Len(mstrFieldCodePrefix)) = mstrFieldCodePrefix Then Return Mid(Left(str, Len(str) - Len(mstrFieldCodeSuffix)), Len(mstrFieldCodePrefix) + 1)
        Return str
    End Function

    ''' <summary>
    ''' Finds sections and fields as DseReport.ScanTemplate does, from row 1 of the used area.
    ''' </summary>
    Private Sub ScanTemplate()
        Dim intColLeft, intColRight, intRowTop, intRowBottom As Integer
        Dim secCurrent As DseSection = Nothing
        Dim secXFirst As DseSection = Nothing
        Dim strPositionNow As String = String.Empty
        Dim boolInXSection As Boolean
        Dim strCellValue As String

        ' Fresh collections on every scan, so a second RunReport does not mix in an earlier
        ' template's sections.
        mfldFields = New DseFieldCollection
        msecSections = New DseSectionCollection
        mfxlsTemplate.ActiveSheet = mintTemplateSheet
        SwFlexCel.Worksheet.GetUsedArea(mfxlsTemplate, intColLeft, intColRight, intRowTop, intRowBottom)
        ' Scanning starts at row 1 so that section row numbers equal sheet row numbers.
        intRowTop = 1
        If intColLeft < 1 Then intColLeft = 1
        mintTemplateColCount = Math.Max(1, mfxlsTemplate.GetColCount(mintTemplateSheet))

        mintColControl = 0
        ' A control column exists only when the top-left used cell is a code starting with H, such
        ' as "<H>". Field scanning then starts one column to its right.
        strCellValue = TemplateCellText(intRowTop, intColLeft)
        If IsFieldCode(strCellValue) AndAlso Left(GetFieldCode(strCellValue), 1) = "H" Then
            mintColControl = intColLeft
            intColLeft += 1
        End If

        For intRow As Integer = intRowTop To intRowBottom
            If mintColControl > 0 Then
                strCellValue = TemplateCellText(intRow, mintColControl)
                ' A non-code cell continues the current section, and so does a repeat of the
                ' current code. For example, "<D>" on rows 5 and 6 gives one D section.
                strCellValue = If(IsFieldCode(strCellValue), GetFieldCode(strCellValue), strPositionNow)
                If strCellValue <> strPositionNow Then
                    strPositionNow = strCellValue
                    secCurrent = New DseSection With {.Position = strPositionNow, .RowStart = intRow}
                    msecSections.Add(secCurrent)
                    ' X rows are not scanned for fields; ScanXSection parses them instead.
                    ' secXFirst ends up holding the last X section started.
                    boolInXSection = Left(strPositionNow, 1) = "X"
                    If boolInXSection Then secXFirst = secCurrent
                End If
            End If

            If Not boolInXSection Then
                For intCol As Integer = intColLeft To intColRight
                    strCellValue = TemplateCellText(intRow, intCol)
                    If IsFieldCode(strCellValue) Then
                        ' A leading "=" marks an aggregate formula; anything else is a database
                        ' field looked up by name.
                        Dim fld As New DseField With {.FieldCode = GetFieldCode(strCellValue), .Row = intRow, .Col = intCol,
                                                      .FieldType = If(Left(strCellValue, 1) = "=", DseFieldType.AggregateFormula, DseFieldType.DatabaseField)}
                        mfldFields.Add(fld)
                        If mintColControl > 0 Then
                            fld.Section = secCurrent
                            ' Fields are added row by row, so each section's fields form one
                            ' contiguous run of positions.
                            If secCurrent.FieldStart = 0 Then secCurrent.FieldStart = mfldFields.Count
                            secCurrent.FieldEnd = mfldFields.Count
                        End If
                    End If
                Next
            End If
            ' Each row extends the current section. Row 1 always opens one here, because it holds
            ' the H code.
            If mintColControl > 0 Then secCurrent.RowEnd = intRow
        Next

        If mintColControl = 0 Then
            If mfldFields.Count = 0 Then
                ' With no fields, the whole used area is one header that is copied once.
                msecSections.Add(New DseSection With {.Position = "H", .RowStart = intRowTop, .RowEnd = intRowBottom})
            Else
                ' The row of the last field is the detail, rows above it the header, rows below the footer.
                Dim intRow As Integer = mfldFields.GetFieldByOldIndex(mfldFields.Count).Row
                ' For example, with fields on rows 2 and 5 in a used area of rows 1–7, the header
                ' is rows 1–4 with the row-2 field, the detail is row 5 with every row-5 field,
                ' and the footer is rows 6–7 with no fields.
                Dim intFieldID As Integer = 1
                If intRow > intRowTop Then
                    secCurrent = New DseSection With {.Position = "H", .RowStart = intRowTop, .RowEnd = intRow - 1}
                    While intFieldID <= mfldFields.Count AndAlso mfldFields.GetFieldByOldIndex(intFieldID).Row < intRow
                        If secCurrent.FieldStart = 0 Then secCurrent.FieldStart = intFieldID
                        secCurrent.FieldEnd = intFieldID
                        mfldFields.GetFieldByOldIndex(intFieldID).Section = secCurrent
                        intFieldID += 1
                    End While
                    msecSections.Add(secCurrent)
                End If
                secCurrent = New DseSection With {.Position = "D", .RowStart = intRow, .RowEnd = intRow, .FieldStart = intFieldID, .FieldEnd = mfldFields.Count}
                msecSections.Add(secCurrent)
                For intFieldID = secCurrent.FieldStart To secCurrent.FieldEnd
                    mfldFields.GetFieldByOldIndex(intFieldID).Section = secCurrent
                Next
                If intRow < intRowBottom Then msecSections.Add(New DseSection With {.Position = "F", .RowStart = intRow + 1, .RowEnd = intRowBottom})
            End If
        End If

        ' Parsed after the loop, so the X section's RowEnd is final.
        If secXFirst IsNot Nothing Then ScanXSection(secXFirst, intColLeft, intColRight)
    End Sub

    ''' <summary>
    ''' The X section's rows become a node tree: first non-blank cell is the name, the next cell the
    ''' value, its column the depth; a blank row ends it.
    ''' </summary>
    Private Sub ScanXSection(secX As DseSection, intColLeft As Integer, intColRight As Integer)
        ' The root stands at depth 1, the control column, so top-level entries must start one
        ' column further right. The code row itself is skipped.
        Dim nodLast As New DseXNode With {.Name = secX.Position}
        Dim intLastColNest As Integer = 1
        secX.Root = nodLast
        For intRow As Integer = secX.RowStart + 1 To secX.RowEnd
            Dim intNestedCol As Integer = 0
            Dim nodNew As New DseXNode
            For intCol As Integer = intColLeft To intColRight
                Dim strCellValue As String = TemplateCellText(intRow, intCol)
                If strCellValue <> "" Then
                    nodNew.Name = strCellValue
                    nodNew.Value = TemplateCellText(intRow, intCol + 1)
                    intNestedCol = intCol
                    Exit For
                End If
            Next
            ' A blank row ends the tree.
            If intNestedCol = 0 Then Exit Sub

            If intNestedCol = intLastColNest + 1 Then
                ' One column deeper makes the new node a child of the previous node. Only the
                ' latest node can gain children, so it has none yet.
                nodLast.Children = New DseXNodeCollection
                nodLast.Children.Add(nodNew)
                nodNew.Parent = nodLast
            ElseIf intNestedCol = intLastColNest Then
                nodLast.Parent.Children.Add(nodNew)
                nodNew.Parent = nodLast.Parent
            ElseIf intNestedCol < intLastColNest Then
                ' Moving k columns left climbs k+1 parents to reach the new node's parent. For
                ' example, a node at column 4 followed by one at column 2 climbs three levels to
                ' the root.
                For intNest As Integer = 1 To intLastColNest - intNestedCol + 1
                    nodLast = nodLast.Parent
                Next
                nodLast.Children.Add(nodNew)
                nodNew.Parent = nodLast
            Else
                ' A jump of more than one column is reported in the root's value, and parsing
                ' stops.
                secX.Root.Value = "Error on line " & intRow
                Exit Sub
            End If
            nodLast = nodNew
            intLastColNest = intNestedCol
        Next
    End Sub

#End Region

#Region "Filling in"

    Private Sub FillInFields(sec As DseSection, intRowOffset As Integer, secDetail As DseSection)
        ' A FieldStart of 0 marks a section without fields.
        If sec.FieldStart = 0 Then Exit Sub
        For intFieldId As Integer = sec.FieldStart To sec.FieldEnd
            Dim fld As DseField = mfldFields.GetFieldByOldIndex(intFieldId)
            Select Case fld.FieldType
                Case DseFieldType.DatabaseField
                    mfxlsReport.SetCellFromString(fld.Row + intRowOffset, fld.Col, DataFieldValue(fld))
                Case DseFieldType.AggregateFormula
                    ' Aggregates are filled only in F sections that follow a detail in the same
                    ' pass; elsewhere the cell keeps what CopySection copied.
                    If Left(sec.Position, 1) = "F" AndAlso secDetail IsNot Nothing Then
                        Dim strFormula As String = CreateAggregateFormula(fld, secDetail)
                        If strFormula <> "" Then mfxlsReport.SetCellValue(fld.Row + intRowOffset, fld.Col, New TFormula(strFormula))
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The grand total's aggregates sum the same column at each footer's first output row.
    ''' </summary>
    Private Sub FillInGrandTotalFields(sec As DseSection, intRowOffset As Integer, listFooterStartRows As List(Of Integer))
        ' Does nothing when the section has no fields or no footer has been written.
        If sec.FieldStart = 0 OrElse listFooterStartRows.Count = 0 Then Exit Sub
        For intFieldId As Integer = sec.FieldStart To sec.FieldEnd
            Dim fld As DseField = mfldFields.GetFieldByOldIndex(intFieldId)
            If fld.FieldType = DseFieldType.AggregateFormula Then
                Dim strColumn As String = SwExcel.Cell.GetColumnName(fld.Col)
                ' For example, footers starting at output rows 8 and 15 with the field in column D
                ' give "=D8+D15". The group totals line up only when the aggregate sits on the
                ' footer's first row.
                mfxlsReport.SetCellValue(fld.Row + intRowOffset, fld.Col, New TFormula("=" & String.Join("+", listFooterStartRows.Select(Function(r) strColumn & r))))
            End If
        Next
    End Sub

    ''' <summary>
    ''' =SUM(AGG(D5)) becomes =SUM(D12:D14) over the detail's output rows (one-row detail), a
    ''' list of the referenced cell in each block (up to 30 records), else the whole block.
    ''' </summary>
    Private Function CreateAggregateFormula(fld As DseField, secDetail As DseSection) As String
        Dim str As String = fld.FieldCode
        ' For "=SUM(AGG(D5))", strLeft becomes "=SUM(", the argument "D5" and strRight ")".
        Dim intLeftPtr As Integer = InStr(UCase(str), "AGG(")
        If intLeftPtr = 0 Then Return ""
        Dim strLeft As String = Left(str, intLeftPtr - 1)
        intLeftPtr += 4
        Dim intRightPtr As Integer = InStr(intLeftPtr, str, ")")
        If intRightPtr = 0 Then Return ""
        Dim strRight As String = Mid(str, intRightPtr + 1)
        ' For a range argument such as "D5:D6", only its first cell is used.
        Dim address As New TCellAddress(SwString.StrLeftBeforeString(Mid(str, intLeftPtr, intRightPtr - intLeftPtr), ":", Mid(str, intLeftPtr, intRightPtr - intLeftPtr)))
        ' The referenced cell must lie within the detail section's template rows; otherwise no
        ' formula is made.
        If address.Row < secDetail.RowStart Or address.Row > secDetail.RowEnd Then Return ""

        ' The 1-based row of the referenced cell within one record's block.
        Dim intOffset As Integer = address.Row - secDetail.RowStart + 1
        Dim intRowsPerRecord As Integer = secDetail.RowCount
        Dim strColumn As String = SwExcel.Cell.GetColumnName(address.Col)
        Dim strRange As String
        If intRowsPerRecord = 1 Then
            If secDetail.OutputRecordCount = 0 Then Return ""
            ' For example, with a detail at template row 5 and 3 records written from row 12, the
            ' range is "D12:D14".
            strRange = strColumn & secDetail.OutputRowStart & ":" & strColumn & (secDetail.OutputRowStart + secDetail.OutputRecordCount - 1)
        ElseIf secDetail.OutputRecordCount <= 30 Then
            ' For example, with 2 rows per record, the reference on the second row and 3 records
            ' from row 12, the result is "D13,D15,D17".
            strRange = String.Join(",", Enumerable.Range(0, secDetail.OutputRecordCount).Select(Function(r) strColumn & (secDetail.OutputRowStart + r * intRowsPerRecord + intOffset - 1)))
        Else
            ' Above 30 records, the whole block is used, including each record's other rows.
            strRange = strColumn & secDetail.OutputRowStart & ":" & strColumn & (secDetail.OutputRowStart + secDetail.OutputRecordCount * intRowsPerRecord - 1)
        End If
        Return strLeft & strRange & strRight
    End Function

#End Region

#Region "Data"

    ''' <summary>
    ''' The current record's column by field code; without one (or past the end) the "_" sources'
    ''' first-row values, else "".
    ''' </summary>
    Private Function DataFieldValue(fld As DseField) As String
        ' The current record's column takes precedence. The "_" values are used only past the last
        ' record or when the table has no such column.
        If Not DataEOF() AndAlso mdtDataTable.Columns.Contains(fld.FieldCode) Then Return SwDataRow.GetStringValue(mdtDataTable.Rows(mintDataTableRow), fld.FieldCode, "")
        Dim strValue As String = String.Empty
        mvarDataExtraValues.TryGetValue(fld.FieldCode, strValue)
        ' TryGetValue leaves Nothing on a miss, hence the fallback to an empty string.
        Return If(strValue, String.Empty)
    End Function

    Private Function DataEOF() As Boolean
        ' No table at all counts as the end of the data.
        Return mdtDataTable Is Nothing OrElse mintDataTableRow >= mdtDataTable.Rows.Count
    End Function

    Private Sub DataMoveNext()
        If Not DataEOF() Then mintDataTableRow += 1
    End Sub

#End Region

End Class

End Namespace
