' Stand-in for FlexCel's XlsFile: an Excel workbook (.xls, .xlsx, .xlsm, delimited text) read and written through NPOI, worked on one active sheet at a time.
Imports System.IO
Imports FlexCel.Core
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel

Namespace XlsAdapter

    ''' <summary>
    ''' Keeps one NPOI XSSF workbook in memory whatever the file format: an .xls file is copied into
    ''' it on Open and copied back into a new HSSF book on Save, and delimited text is parsed into a
    ''' fresh one-sheet book. Rows, columns and sheets are 1-based at the public surface and shifted
    ''' down by one for NPOI. Most members work on the sheet named by the active-sheet index, so
    ''' ActiveSheet must be set before cell, row, column, format, range or validation calls on
    ''' another sheet. Styles copied in from other books are cached per source book until NewFile or
    ''' Open clears the cache.
    ''' </summary>
    Public Class XlsFile
        Private mvarBook As XSSFWorkbook
        Private mvarActiveSheet As Integer = 1
        Private mvarHasMacros As Boolean
        Private ReadOnly mvarCustomProperties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>Styles made in this book for each source book that InsertAndCopyRange copied from.</summary>
        Private ReadOnly mvarStyleMaps As New Dictionary(Of IWorkbook, Dictionary(Of Short, ICellStyle))

        Public Property AllowOverwritingFiles As Boolean
        Public Property ActiveFileName As String = String.Empty
        Public Property DefaultRowHeightAutomatic As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(ByVal fileName As String, ByVal allowOverwritingFiles As Boolean)
            Me.AllowOverwritingFiles = allowOverwritingFiles
            Open(fileName)
        End Sub

        Public Sub NewFile(ByVal sheetCount As Integer)
            mvarBook = New XSSFWorkbook()
            For intSheet As Integer = 1 To sheetCount
                mvarBook.CreateSheet("Sheet" & intSheet)
            Next
            mvarActiveSheet = 1
            mvarHasMacros = False
            mvarCustomProperties.Clear()
            mvarStyleMaps.Clear()
            ActiveFileName = String.Empty
        End Sub

#Region " Files "

        Public Sub Open(ByVal fileName As String)
            Dim book As IWorkbook
            Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                book = WorkbookFactory.Create(fs)
            End Using
            mvarCustomProperties.Clear()
            mvarStyleMaps.Clear()
            If TypeOf book Is XSSFWorkbook Then
                mvarBook = DirectCast(book, XSSFWorkbook)
                mvarHasMacros = mvarBook.IsMacroEnabled()
                For Each prop As NPOI.OpenXmlFormats.CT_Property In mvarBook.GetProperties().CustomProperties.GetUnderlyingProperties().GetPropertyList()
                    mvarCustomProperties(prop.name) = prop.Item
                Next
            Else
                ' An .xls book is copied into a new XSSF book through SheetCopier, which copies no
                ' VBA project, defined names or data validations, so a later save leaves them out
                ' even though HasMacros reports the macros found here; FlexCel keeps the whole
                ' file when it opens and saves .xls.
                Dim hssf As NPOI.HSSF.UserModel.HSSFWorkbook = DirectCast(book, NPOI.HSSF.UserModel.HSSFWorkbook)
                mvarHasMacros = hssf.Directory.HasEntry("_VBA_PROJECT_CUR")
                If hssf.DocumentSummaryInformation IsNot Nothing AndAlso hssf.DocumentSummaryInformation.CustomProperties IsNot Nothing Then
                    For Each key As Object In hssf.DocumentSummaryInformation.CustomProperties.Keys
                        mvarCustomProperties(CStr(key)) = hssf.DocumentSummaryInformation.CustomProperties(key)
                    Next
                End If
                mvarBook = New XSSFWorkbook()
                SheetCopier.CopyBook(book, mvarBook)
            End If
            mvarActiveSheet = mvarBook.ActiveSheetIndex + 1
            ActiveFileName = fileName
        End Sub

        ''' <summary>Loads delimited text into a new one-sheet book, starting at the given row and column; numbers become numbers.</summary>
        Public Sub Open(ByVal fileName As String, ByVal fileFormat As TFileFormats, ByVal delimiter As Char, ByVal firstRow As Integer, ByVal firstCol As Integer, ByVal columnFormats As Object)
            ' columnFormats is never read: each field becomes a number when it parses in the
            ' current culture and text otherwise, whereas FlexCel imports each column with the
            ' type columnFormats gives it.
            If fileFormat <> TFileFormats.Text Then
                Open(fileName)
                Return
            End If
            NewFile(1)
            Dim intRow As Integer = firstRow
            For Each fields As List(Of String) In TextTable.Read(File.ReadAllText(fileName), delimiter)
                For intField As Integer = 0 To fields.Count - 1
                    Dim dbl As Double
                    If fields(intField) = String.Empty Then Continue For
                    If Double.TryParse(fields(intField), Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, dbl) Then
                        SetCellValue(intRow, firstCol + intField, dbl)
                    Else
                        SetCellValue(intRow, firstCol + intField, fields(intField))
                    End If
                Next
                intRow += 1
            Next
            ActiveFileName = fileName
        End Sub

        ''' <summary>Saves in the format the extension names: .xls, .xlsm, .csv/.txt (the active sheet as comma-delimited text), else .xlsx.</summary>
        Public Sub Save(ByVal fileName As String)
            Select Case Path.GetExtension(fileName).ToLower()
                Case ".xls" : Save(fileName, TFileFormats.Xls, ","c)
                Case ".xlsm" : Save(fileName, TFileFormats.Xlsm, ","c)
                Case ".csv", ".txt" : Save(fileName, TFileFormats.Text, ","c)
                Case Else : Save(fileName, TFileFormats.Xlsx, ","c)
            End Select
        End Sub

        Public Sub Save(ByVal fileName As String, ByVal fileFormat As TFileFormats, ByVal delimiter As Char)
            If File.Exists(fileName) AndAlso Not AllowOverwritingFiles Then Throw New IOException("File '" & fileName & "' already exists.")
            If fileFormat = TFileFormats.Automatic Then
                Save(fileName)
                Return
            End If
            Using fs As New FileStream(fileName, FileMode.Create)
                If fileFormat = TFileFormats.Text Then
                    Using writer As New StreamWriter(fs)
                        For intRow As Integer = 1 To RowCount
                            Dim fields As New List(Of String)
                            For intCol As Integer = 1 To ColCount
                                fields.Add(GetStringFromCell(intRow, intCol))
                            Next
                            writer.WriteLine(TextTable.Join(fields, delimiter))
                        Next
                    End Using
                ElseIf fileFormat = TFileFormats.Xls Then
                    Dim hssf As New NPOI.HSSF.UserModel.HSSFWorkbook()
                    SheetCopier.CopyBook(mvarBook, hssf)
                    hssf.SetActiveSheet(mvarActiveSheet - 1)
                    hssf.Write(fs)
                Else
                    mvarBook.WorkbookType = If(fileFormat = TFileFormats.Xlsm, XSSFWorkbookType.XLSM, XSSFWorkbookType.XLSX)
                    mvarBook.SetActiveSheet(mvarActiveSheet - 1)
                    mvarBook.Write(fs, True)
                End If
            End Using
            ActiveFileName = fileName
        End Sub

        Public Function HasMacros() As Boolean
            Return mvarHasMacros
        End Function

        Public ReadOnly Property DocumentProperties As TDocumentProperties
            Get
                Return New TDocumentProperties(mvarCustomProperties)
            End Get
        End Property

#End Region

#Region " Sheets "

        Friend ReadOnly Property Book As XSSFWorkbook
            Get
                Return mvarBook
            End Get
        End Property

        Friend ReadOnly Property Sheet As ISheet
            Get
                Return mvarBook.GetSheetAt(mvarActiveSheet - 1)
            End Get
        End Property

        Public ReadOnly Property SheetCount As Integer
            Get
                Return mvarBook.NumberOfSheets
            End Get
        End Property

        Public ReadOnly Property SheetCountVisible As Integer
            Get
                Dim intCount As Integer = 0
                For intSheet As Integer = 1 To SheetCount
                    If GetSheetVisible(intSheet) = TXlsSheetVisible.Visible Then intCount += 1
                Next
                Return intCount
            End Get
        End Property

        ''' <summary>1-based.</summary>
        Public Property ActiveSheet As Integer
            Get
                Return mvarActiveSheet
            End Get
            Set(ByVal value As Integer)
                If value < 1 OrElse value > SheetCount Then Throw New ArgumentOutOfRangeException("ActiveSheet", "Sheet " & value & " does not exist.")
                mvarActiveSheet = value
            End Set
        End Property

        Public Property ActiveSheetByName As String
            Get
                Return SheetName
            End Get
            Set(ByVal value As String)
                ActiveSheet = GetSheetIndex(value, True)
            End Set
        End Property

        Public Property SheetName As String
            Get
                Return mvarBook.GetSheetName(mvarActiveSheet - 1)
            End Get
            Set(ByVal value As String)
                mvarBook.SetSheetName(mvarActiveSheet - 1, value)
            End Set
        End Property

        Public Function GetSheetName(ByVal sheetIndex As Integer) As String
            Return mvarBook.GetSheetName(sheetIndex - 1)
        End Function

        ''' <summary>1-based index; a missing name throws, or gives -1 when throwIfNotFound is False.</summary>
        Public Function GetSheetIndex(ByVal name As String, ByVal throwIfNotFound As Boolean) As Integer
            Dim intIndex As Integer = mvarBook.GetSheetIndex(name)
            If intIndex < 0 AndAlso throwIfNotFound Then Throw New ArgumentException("Sheet '" & name & "' does not exist.")
            Return If(intIndex < 0, -1, intIndex + 1)
        End Function

        Public Property SheetVisible As TXlsSheetVisible
            Get
                Return GetSheetVisible(mvarActiveSheet)
            End Get
            Set(ByVal value As TXlsSheetVisible)
                mvarBook.SetSheetHidden(mvarActiveSheet - 1, CType(CInt(value), SheetState))
            End Set
        End Property

        Public Function GetSheetVisible(ByVal sheetIndex As Integer) As TXlsSheetVisible
            Return If(mvarBook.IsSheetVeryHidden(sheetIndex - 1), TXlsSheetVisible.VeryHidden, If(mvarBook.IsSheetHidden(sheetIndex - 1), TXlsSheetVisible.Hidden, TXlsSheetVisible.Visible))
        End Function

        ''' <summary>Deletes sheetCount sheets starting at the active one.</summary>
        Public Sub DeleteSheet(ByVal sheetCount As Integer)
            For intCount As Integer = 1 To sheetCount
                mvarBook.RemoveSheetAt(mvarActiveSheet - 1)
            Next
            If mvarActiveSheet > Me.SheetCount Then mvarActiveSheet = Me.SheetCount
        End Sub

        ''' <summary>Empties the active sheet: cells, row and column formats, merged cells and data validations.</summary>
        Public Sub ClearSheet()
            Dim sh As ISheet = Sheet
            For intRow As Integer = sh.LastRowNum To 0 Step -1
                Dim row As IRow = sh.GetRow(intRow)
                If row IsNot Nothing Then sh.RemoveRow(row)
            Next
            For intRegion As Integer = sh.NumMergedRegions - 1 To 0 Step -1
                sh.RemoveMergedRegion(intRegion)
            Next
            DirectCast(sh, XSSFSheet).GetCTWorksheet().dataValidations = Nothing
        End Sub

        ''' <summary>Inserts sheetCount sheets before position insertBefore (1-based; SheetCount + 1 appends): copies of sourceWorkbook's sheets from copyFrom on, or empty sheets when copyFrom is 0.</summary>
        Public Sub InsertAndCopySheets(ByVal copyFrom As Integer, ByVal insertBefore As Integer, ByVal sheetCount As Integer, Optional ByVal sourceWorkbook As XlsFile = Nothing)
            If sourceWorkbook Is Nothing Then sourceWorkbook = Me
            Dim sheets As New List(Of Integer)
            For intCount As Integer = 0 To sheetCount - 1
                sheets.Add(If(copyFrom <= 0, 0, copyFrom + intCount))
            Next
            InsertAndCopySheets(sheets.ToArray(), insertBefore, sourceWorkbook)
        End Sub

        Public Sub InsertAndCopySheets(ByVal sheetsToCopy As Integer(), ByVal insertBefore As Integer, ByVal sourceWorkbook As XlsFile)
            ' The sources are read before any insert, so copying a book into itself copies the sheets as they were.
            Dim sources As ISheet() = sheetsToCopy.Select(Function(i) If(i <= 0, Nothing, sourceWorkbook.Book.GetSheetAt(i - 1))).ToArray()
            Dim intPosition As Integer = insertBefore - 1
            For Each source As ISheet In sources
                Dim target As ISheet = mvarBook.CreateSheet(UniqueSheetName(If(source Is Nothing, "Sheet" & (SheetCount + 1), source.SheetName)))
                If source IsNot Nothing Then SheetCopier.CopySheet(source, target, New Dictionary(Of Short, ICellStyle))
                mvarBook.SetSheetOrder(target.SheetName, Math.Min(intPosition, SheetCount - 1))
                intPosition += 1
            Next
            mvarBook.SetActiveSheet(Math.Min(mvarActiveSheet, SheetCount) - 1)
        End Sub

        Private Function UniqueSheetName(ByVal name As String) As String
            Dim result As String = name
            Dim intCount As Integer = 1
            While mvarBook.GetSheetIndex(result) >= 0
                intCount += 1
                result = Left(name, 31 - 4) & " (" & intCount & ")"
            End While
            Return result
        End Function

#End Region

#Region " Formats "

        Public ReadOnly Property DefaultFormatId As Integer
            Get
                Return 0
            End Get
        End Property

        Public Function GetDefaultFormat() As TFlxFormat
            Return GetFormat(DefaultFormatId)
        End Function

        ''' <summary>
        ''' The returned format holds only the number format, hidden flag, alignments, wrap, font
        ''' name, size, bold, italic and strikeout flags and the parent style name; fill, borders,
        ''' font color, underline and lock state are not read, unlike FlexCel, whose GetFormat
        ''' returns every part of the format.
        ''' </summary>
        Public Function GetFormat(ByVal xf As Integer) As TFlxFormat
            Return FormatConverter.ToFormat(mvarBook, mvarBook.GetCellStyleAt(xf))
        End Function

        ''' <summary>Adds the format to the book and returns its index.</summary>
        Public Function AddFormat(ByVal format As TFlxFormat) As Integer
            Dim style As ICellStyle = mvarBook.CreateCellStyle()
            If format.SourceIndex >= 0 AndAlso format.SourceIndex < mvarBook.NumCellStyles Then style.CloneStyleFrom(mvarBook.GetCellStyleAt(format.SourceIndex))
            FormatConverter.Apply(mvarBook, style, format)
            Return style.Index
        End Function

        Public Sub SetFormat(ByVal xf As Integer, ByVal format As TFlxFormat)
            ' Apply writes only those same fields, so the style keeps its fill, borders, lock
            ' state, font color and underline, whereas FlexCel's SetFormat replaces the whole
            ' format.
            FormatConverter.Apply(mvarBook, mvarBook.GetCellStyleAt(xf), format)
        End Sub

        Public Function GetCellFormat(ByVal row As Integer, ByVal col As Integer) As Integer
            Dim cell As ICell = GetCell(row, col)
            If cell IsNot Nothing Then Return cell.CellStyle.Index
            Dim r As IRow = Sheet.GetRow(row - 1)
            If r IsNot Nothing AndAlso r.IsFormatted Then Return r.RowStyle.Index
            Return GetColFormat(col)
        End Function

        Public Function GetRowFormat(ByVal row As Integer) As Integer
            Dim r As IRow = Sheet.GetRow(row - 1)
            If r Is Nothing OrElse Not r.IsFormatted OrElse r.RowStyle Is Nothing Then Return DefaultFormatId
            Return r.RowStyle.Index
        End Function

        ''' <summary>When resetRow is set, the cells already in the row take the format too.</summary>
        Public Sub SetRowFormat(ByVal row As Integer, ByVal xf As Integer, ByVal resetRow As Boolean)
            Dim r As IRow = GetOrCreateRow(row)
            r.RowStyle = mvarBook.GetCellStyleAt(xf)
            If resetRow Then
                For Each cell As ICell In r.Cells
                    cell.CellStyle = r.RowStyle
                Next
            End If
        End Sub

        Public Function GetColFormat(ByVal col As Integer) As Integer
            Dim style As ICellStyle = Sheet.GetColumnStyle(col - 1)
            Return If(style Is Nothing, DefaultFormatId, style.Index)
        End Function

        ''' <summary>When resetColumnCells is set, the cells already in the column take the format too.</summary>
        Public Sub SetColFormat(ByVal col As Integer, ByVal xf As Integer, ByVal resetColumnCells As Boolean)
            Dim style As ICellStyle = mvarBook.GetCellStyleAt(xf)
            Sheet.SetDefaultColumnStyle(col - 1, style)
            If resetColumnCells Then
                For intRow As Integer = 1 To RowCount
                    Dim cell As ICell = GetCell(intRow, col)
                    If cell IsNot Nothing Then cell.CellStyle = style
                Next
            End If
        End Sub

#End Region

#Region " Rows and columns "

        ''' <summary>Twentieths of a point.</summary>
        Public Property DefaultRowHeight As Integer
            Get
                Return Sheet.DefaultRowHeight
            End Get
            Set(ByVal value As Integer)
                Sheet.DefaultRowHeight = CShort(value)
            End Set
        End Property

        ''' <summary>Twentieths of a point.</summary>
        Public Function GetRowHeight(ByVal row As Integer) As Integer
            Dim r As IRow = Sheet.GetRow(row - 1)
            Return If(r Is Nothing, Sheet.DefaultRowHeight, r.Height)
        End Function

        Public Function GetRowHidden(ByVal row As Integer) As Boolean
            Dim r As IRow = Sheet.GetRow(row - 1)
            Return r IsNot Nothing AndAlso r.ZeroHeight
        End Function

        ''' <summary>1/256 of a character of the default font.</summary>
        Public Function GetColWidth(ByVal col As Integer) As Integer
            Return Sheet.GetColumnWidth(col - 1)
        End Function

        Public Sub SetColWidth(ByVal col As Integer, ByVal width As Integer)
            Sheet.SetColumnWidth(col - 1, Math.Min(width, 255 * 256))
        End Sub

        Public Function GetColHidden(ByVal col As Integer) As Boolean
            Return Sheet.IsColumnHidden(col - 1)
        End Function

        Public Sub SetColHidden(ByVal col As Integer, ByVal hidden As Boolean)
            Sheet.SetColumnHidden(col - 1, hidden)
        End Sub

        ''' <summary>Sets the width to fit the longest text shown in the column, times adjustment; ignoreStrings leaves text cells out.</summary>
        Public Sub AutofitCol(ByVal col As Integer, ByVal ignoreStrings As Boolean, ByVal adjustment As Double)
            Dim intMax As Integer = 0
            For intRow As Integer = 1 To RowCount
                Dim cell As ICell = GetCell(intRow, col)
                If cell Is Nothing OrElse (ignoreStrings AndAlso cell.CellType = CellType.String) Then Continue For
                ' The width is estimated from the character count of each line, scaled by font
                ' height over 11 points and by 1.1 for bold; for example, 10 characters in
                ' 11-point regular text give (10 + 1) * 256 = 2816 before adjustment. FlexCel
                ' instead measures the rendered text.
                Dim font As IFont = cell.CellStyle.GetFont(mvarBook)
                Dim dblScale As Double = font.FontHeightInPoints / 11.0 * If(font.IsBold, 1.1, 1.0)
                For Each strLine As String In GetStringFromCell(intRow, col).Split(ControlChars.Lf)
                    intMax = Math.Max(intMax, CInt((strLine.Length + 1) * 256 * dblScale))
                Next
            Next
            If intMax > 0 Then SetColWidth(col, CInt(intMax * adjustment))
        End Sub

        Public ReadOnly Property RowCount As Integer
            Get
                Return GetRowCount(mvarActiveSheet)
            End Get
        End Property

        ''' <summary>Last row that holds anything, on a 1-based sheet.</summary>
        Public Function GetRowCount(ByVal sheetIndex As Integer) As Integer
            Dim sh As ISheet = mvarBook.GetSheetAt(sheetIndex - 1)
            Return If(sh.PhysicalNumberOfRows = 0, 0, sh.LastRowNum + 1)
        End Function

        Public ReadOnly Property ColCount As Integer
            Get
                Return GetColCount(mvarActiveSheet)
            End Get
        End Property

        ''' <summary>Last column that holds a cell (with or without value) in any row.</summary>
        Public Function GetColCount(ByVal sheetIndex As Integer) As Integer
            Dim intMax As Integer = 0
            For Each r As IRow In EnumerateRows(mvarBook.GetSheetAt(sheetIndex - 1))
                intMax = Math.Max(intMax, CInt(r.LastCellNum))
            Next
            Return intMax
        End Function

        ''' <summary>Last column that holds a value in any row of the active sheet.</summary>
        Public Function ColCountOnlyData() As Integer
            Dim intMax As Integer = 0
            For Each r As IRow In EnumerateRows(Sheet)
                For Each cell As ICell In r.Cells
                    If cell.CellType <> CellType.Blank Then intMax = Math.Max(intMax, cell.ColumnIndex + 1)
                Next
            Next
            Return intMax
        End Function

        ''' <summary>Number of cells stored in the row.</summary>
        Public Function ColCountInRow(ByVal row As Integer) As Integer
            Dim r As IRow = Sheet.GetRow(row - 1)
            Return If(r Is Nothing, 0, r.PhysicalNumberOfCells)
        End Function

        ''' <summary>Column (1-based) of the index-th (1-based) stored cell of the row.</summary>
        Public Function ColFromIndex(ByVal row As Integer, ByVal index As Integer) As Integer
            Dim r As IRow = Sheet.GetRow(row - 1)
            If r Is Nothing Then Return 0
            Dim cells As List(Of ICell) = r.Cells.OrderBy(Function(c) c.ColumnIndex).ToList()
            Return If(index < 1 OrElse index > cells.Count, 0, cells(index - 1).ColumnIndex + 1)
        End Function

        Private Shared Iterator Function EnumerateRows(ByVal sh As ISheet) As IEnumerable(Of IRow)
            Dim e As IEnumerator = sh.GetRowEnumerator()
            While e.MoveNext()
                Yield DirectCast(e.Current, IRow)
            End While
        End Function

        Private Function GetOrCreateRow(ByVal row As Integer) As IRow
            Dim r As IRow = Sheet.GetRow(row - 1)
            Return If(r, Sheet.CreateRow(row - 1))
        End Function

        Private Function GetCell(ByVal row As Integer, ByVal col As Integer) As ICell
            Dim r As IRow = Sheet.GetRow(row - 1)
            Return If(r Is Nothing, Nothing, r.GetCell(col - 1))
        End Function

#End Region

#Region " Cells "

        ''' <summary>The cell's value as shown with its number format; a formula gives its last result.</summary>
        Public Function GetStringFromCell(ByVal row As Integer, ByVal col As Integer) As String
            Dim cell As ICell = GetCell(row, col)
            If cell Is Nothing Then Return String.Empty
            Dim kind As CellType = If(cell.CellType = CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
            Select Case kind
                Case CellType.Numeric
                    Return New DataFormatter().FormatRawCellContents(cell.NumericCellValue, cell.CellStyle.DataFormat, cell.CellStyle.GetDataFormatString())
                Case CellType.String : Return cell.StringCellValue
                Case CellType.Boolean : Return If(cell.BooleanCellValue, "TRUE", "FALSE")
                Case CellType.Error : Return FormulaError.ForInt(cell.ErrorCellValue).String
                Case Else : Return String.Empty
            End Select
        End Function

        ''' <summary>Nothing or DBNull empties the cell; numbers, dates and booleans keep their type; a date in an unformatted cell gets a date format.</summary>
        Public Sub SetCellValue(ByVal row As Integer, ByVal col As Integer, ByVal value As Object)
            Dim r As IRow = GetOrCreateRow(row)
            Dim cell As ICell = If(r.GetCell(col - 1), r.CreateCell(col - 1))
            If value Is Nothing OrElse TypeOf value Is DBNull Then
                cell.SetBlank()
            ElseIf TypeOf value Is TFormula Then
                cell.SetCellFormula(DirectCast(value, TFormula).Text.TrimStart("="c))
            ElseIf TypeOf value Is String OrElse TypeOf value Is Char Then
                cell.SetCellValue(CStr(value))
            ElseIf TypeOf value Is Boolean Then
                cell.SetCellValue(CBool(value))
            ElseIf TypeOf value Is DateTime Then
                cell.SetCellValue(CDate(value))
                If Not DateUtil.IsADateFormat(cell.CellStyle.DataFormat, cell.CellStyle.GetDataFormatString()) Then
                    Dim style As ICellStyle = mvarBook.CreateCellStyle()
                    style.CloneStyleFrom(cell.CellStyle)
                    style.DataFormat = mvarBook.CreateDataFormat().GetFormat(If(CDate(value).TimeOfDay = TimeSpan.Zero, "m/d/yyyy", "m/d/yyyy h:mm"))
                    cell.CellStyle = style
                End If
            ElseIf IsNumeric(value) AndAlso Not TypeOf value Is String Then
                cell.SetCellValue(Convert.ToDouble(value))
            Else
                cell.SetCellValue(value.ToString())
            End If
        End Sub

        ''' <summary>Nothing for an empty cell; a Double, String or Boolean; a TFormula for a formula; an error as its text ("#DIV/0!").</summary>
        Public Function GetCellValue(ByVal row As Integer, ByVal col As Integer) As Object
            Dim cell As ICell = GetCell(row, col)
            If cell Is Nothing Then Return Nothing
            Select Case cell.CellType
                Case CellType.Numeric : Return cell.NumericCellValue
                Case CellType.String : Return cell.StringCellValue
                Case CellType.Boolean : Return cell.BooleanCellValue
                ' FlexCel returns a TFlxFormulaErrorValue for an error cell, not its text as here.
                Case CellType.Error : Return FormulaError.ForInt(cell.ErrorCellValue).String
                Case CellType.Formula : Return New TFormula("=" & cell.CellFormula)
                Case Else : Return Nothing
            End Select
        End Function

        ''' <summary>Enters text as Excel does when it is typed: numbers, TRUE/FALSE and dates take their type (a date gets a date format), anything else stays text.</summary>
        Public Sub SetCellFromString(ByVal row As Integer, ByVal col As Integer, ByVal value As String)
            Dim dbl As Double
            Dim dt As DateTime
            If String.IsNullOrEmpty(value) Then
                SetCellValue(row, col, Nothing)
            ElseIf Double.TryParse(value, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.CurrentCulture, dbl) Then
                SetCellValue(row, col, dbl)
            ElseIf String.Equals(value, "TRUE", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(value, "FALSE", StringComparison.OrdinalIgnoreCase) Then
                SetCellValue(row, col, String.Equals(value, "TRUE", StringComparison.OrdinalIgnoreCase))
            ElseIf DateTime.TryParse(value, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, dt) Then
                SetCellValue(row, col, dt)
            Else
                SetCellValue(row, col, value)
            End If
        End Sub

        ''' <summary>Next cell after start (Nothing: from the first) whose shown text matches; by rows or by columns, within range or the used area.</summary>
        Public Function Find(ByVal value As Object, ByVal range As TXlsCellRange, ByVal start As TCellAddress, ByVal byRows As Boolean, ByVal caseSensitive As Boolean, ByVal searchInFormulas As Boolean, ByVal wholeCellContents As Boolean) As TCellAddress
            Dim strFind As String = Convert.ToString(value)
            Dim comparison As StringComparison = If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            If range Is Nothing Then range = New TXlsCellRange(1, 1, RowCount, ColCount)
            Dim intOuterCount As Integer = If(byRows, range.Bottom - range.Top, range.Right - range.Left)
            Dim intInnerCount As Integer = If(byRows, range.Right - range.Left, range.Bottom - range.Top)
            For intOuter As Integer = 0 To intOuterCount
                For intInner As Integer = 0 To intInnerCount
                    Dim intRow As Integer = range.Top + If(byRows, intOuter, intInner)
                    Dim intCol As Integer = range.Left + If(byRows, intInner, intOuter)
                    If start IsNot Nothing Then
                        If byRows AndAlso (intRow < start.Row OrElse (intRow = start.Row AndAlso intCol <= start.Col)) Then Continue For
                        If Not byRows AndAlso (intCol < start.Col OrElse (intCol = start.Col AndAlso intRow <= start.Row)) Then Continue For
                    End If
                    Dim cell As ICell = GetCell(intRow, intCol)
                    If cell Is Nothing Then Continue For
                    Dim strText As String = If(searchInFormulas AndAlso cell.CellType = CellType.Formula, "=" & cell.CellFormula, GetStringFromCell(intRow, intCol))
                    If If(wholeCellContents, String.Equals(strText, strFind, comparison), strText.IndexOf(strFind, comparison) >= 0) Then Return New TCellAddress(intRow, intCol)
                Next
            Next
            Return Nothing
        End Function

#End Region

#Region " Ranges "

        ''' <summary>Copies the cells of sourceRange on sourceSheet (1-based) of sourceWorkbook destCount times, one block under the other, to destRow/destCol of the active sheet: values, formulas with their relative references moved as Excel moves them, formats, row heights and merged cells. ShiftRowDown first moves the rows from destRow down to make room.</summary>
        Public Sub InsertAndCopyRange(ByVal sourceRange As TXlsCellRange, ByVal destRow As Integer, ByVal destCol As Integer, ByVal destCount As Integer, ByVal insertMode As TFlxInsertMode, ByVal copyMode As TRangeCopyMode, ByVal sourceWorkbook As XlsFile, ByVal sourceSheet As Integer)
            Dim source As ISheet = sourceWorkbook.Book.GetSheetAt(sourceSheet - 1)
            Dim intRows As Integer = sourceRange.Bottom - sourceRange.Top + 1
            Dim intColShift As Integer = destCol - sourceRange.Left
            ' copyMode is never read, so values, formulas and formats are always copied, and only
            ' ShiftRowDown moves existing cells while other insert modes overwrite the
            ' destination; FlexCel honours the copy mode and shifts cells for each insert mode.
            If insertMode = TFlxInsertMode.ShiftRowDown AndAlso Sheet.PhysicalNumberOfRows > 0 AndAlso destRow - 1 <= Sheet.LastRowNum Then Sheet.ShiftRows(destRow - 1, Sheet.LastRowNum, intRows * destCount)
            Dim styles As Dictionary(Of Short, ICellStyle) = Nothing
            If Not mvarStyleMaps.TryGetValue(source.Workbook, styles) Then
                styles = New Dictionary(Of Short, ICellStyle)
                mvarStyleMaps(source.Workbook) = styles
            End If
            Dim boolSameBook As Boolean = source.Workbook Is mvarBook
            For intCopy As Integer = 0 To destCount - 1
                Dim intRowShift As Integer = destRow + intCopy * intRows - sourceRange.Top
                For intRow As Integer = sourceRange.Top To sourceRange.Bottom
                    Dim srcRow As IRow = source.GetRow(intRow - 1)
                    If srcRow Is Nothing Then Continue For
                    Dim dstRow As IRow = GetOrCreateRow(intRow + intRowShift)
                    dstRow.Height = srcRow.Height
                    dstRow.ZeroHeight = srcRow.ZeroHeight
                    If srcRow.IsFormatted AndAlso srcRow.RowStyle IsNot Nothing Then dstRow.RowStyle = SheetCopier.MapStyle(srcRow.RowStyle, source.Workbook, mvarBook, styles, boolSameBook)
                    For Each srcCell As ICell In srcRow.Cells
                        If srcCell.ColumnIndex + 1 < sourceRange.Left OrElse srcCell.ColumnIndex + 1 > sourceRange.Right Then Continue For
                        Dim dstCell As ICell = If(dstRow.GetCell(srcCell.ColumnIndex + intColShift), dstRow.CreateCell(srcCell.ColumnIndex + intColShift))
                        dstCell.CellStyle = SheetCopier.MapStyle(srcCell.CellStyle, source.Workbook, mvarBook, styles, boolSameBook)
                        Select Case srcCell.CellType
                            Case CellType.Numeric : dstCell.SetCellValue(srcCell.NumericCellValue)
                            Case CellType.String : dstCell.SetCellValue(srcCell.StringCellValue)
                            Case CellType.Boolean : dstCell.SetCellValue(srcCell.BooleanCellValue)
                            Case CellType.Error : dstCell.SetCellErrorValue(srcCell.ErrorCellValue)
                            Case CellType.Formula : dstCell.SetCellFormula(MoveFormula(srcCell.CellFormula, DirectCast(source.Workbook, XSSFWorkbook), sourceSheet - 1, intRowShift, intColShift))
                            Case Else : dstCell.SetBlank()
                        End Select
                    Next
                Next
                For intRegion As Integer = 0 To source.NumMergedRegions - 1
                    Dim region As CellRangeAddress = source.GetMergedRegion(intRegion)
                    If region.FirstRow + 1 >= sourceRange.Top AndAlso region.LastRow + 1 <= sourceRange.Bottom AndAlso region.FirstColumn + 1 >= sourceRange.Left AndAlso region.LastColumn + 1 <= sourceRange.Right Then
                        Sheet.AddMergedRegion(New CellRangeAddress(region.FirstRow + intRowShift, region.LastRow + intRowShift, region.FirstColumn + intColShift, region.LastColumn + intColShift))
                    End If
                Next
            Next
        End Sub

        ''' <summary>The formula as it reads when its cell moves by rows and cols: relative references move, absolute ones stay.</summary>
        Private Shared Function MoveFormula(ByVal formula As String, ByVal book As XSSFWorkbook, ByVal sheetIndex As Integer, ByVal rows As Integer, ByVal cols As Integer) As String
            Dim evalBook As XSSFEvaluationWorkbook = XSSFEvaluationWorkbook.Create(book)
            Dim ptgs As NPOI.SS.Formula.PTG.Ptg() = NPOI.SS.Formula.FormulaParser.Parse(formula, evalBook, NPOI.SS.Formula.FormulaType.Cell, sheetIndex, -1)
            Dim version As NPOI.SS.SpreadsheetVersion = NPOI.SS.SpreadsheetVersion.EXCEL2007
            If rows <> 0 Then NPOI.SS.Formula.FormulaShifter.CreateForRowCopy(sheetIndex, book.GetSheetName(sheetIndex), 0, version.LastRowIndex, rows, version).AdjustFormula(ptgs, sheetIndex)
            If cols <> 0 Then NPOI.SS.Formula.FormulaShifter.CreateForColumnCopy(sheetIndex, book.GetSheetName(sheetIndex), 0, version.LastColumnIndex, cols, version).AdjustFormula(ptgs, sheetIndex)
            Return NPOI.SS.Formula.FormulaRenderer.ToFormulaString(evalBook, ptgs)
        End Function

        ''' <summary>ShiftColRight removes the range's columns from the whole active sheet and moves the columns on their right left (cells, widths, formulas).</summary>
        Public Sub DeleteRange(ByVal range As TXlsCellRange, ByVal insertMode As TFlxInsertMode)
            ' Any mode other than ShiftColRight throws here, while FlexCel also deletes ranges
            ' with the row and range shift modes.
            If insertMode <> TFlxInsertMode.ShiftColRight Then Throw New NotSupportedException("DeleteRange: only ShiftColRight is supported.")
            Dim intCount As Integer = range.Right - range.Left + 1
            Dim intLast As Integer = ColCount
            For Each r As IRow In EnumerateRows(Sheet).ToList()
                For intCol As Integer = range.Left To range.Right
                    Dim cell As ICell = r.GetCell(intCol - 1)
                    If cell IsNot Nothing Then r.RemoveCell(cell)
                Next
            Next
            For intCol As Integer = range.Left To intLast - intCount
                SetColWidth(intCol, GetColWidth(intCol + intCount))
            Next
            If intLast > range.Right Then DirectCast(Sheet, XSSFSheet).ShiftColumns(range.Right, intLast - 1, -intCount)
        End Sub

#End Region

#Region " Validations, names, printing "

        Public ReadOnly Property DataValidationCount As Integer
            Get
                Return Sheet.GetDataValidations().Count
            End Get
        End Property

        ''' <summary>1-based.</summary>
        Public Function GetDataValidationInfo(ByVal index As Integer) As TDataValidationInfo
            Return New TDataValidationInfo(Sheet.GetDataValidations()(index - 1))
        End Function

        Public Function GetDataValidationRanges(ByVal index As Integer) As TXlsCellRange()
            Return Sheet.GetDataValidations()(index - 1).Regions.CellRangeAddresses.Select(Function(a) New TXlsCellRange(a.FirstRow + 1, a.FirstColumn + 1, a.LastRow + 1, a.LastColumn + 1)).ToArray()
        End Function

        Public Sub AddDataValidation(ByVal range As TXlsCellRange, ByVal info As TDataValidationInfo)
            Dim source As IDataValidation = info.Validation
            Dim helper As IDataValidationHelper = Sheet.GetDataValidationHelper()
            Dim target As IDataValidation = helper.CreateValidation(source.ValidationConstraint, New CellRangeAddressList(range.Top - 1, range.Bottom - 1, range.Left - 1, range.Right - 1))
            target.EmptyCellAllowed = source.EmptyCellAllowed
            target.ErrorStyle = source.ErrorStyle
            target.ShowErrorBox = source.ShowErrorBox
            target.ShowPromptBox = source.ShowPromptBox
            target.SuppressDropDownArrow = source.SuppressDropDownArrow
            If source.ErrorBoxTitle IsNot Nothing OrElse source.ErrorBoxText IsNot Nothing Then target.CreateErrorBox(source.ErrorBoxTitle, source.ErrorBoxText)
            If source.PromptBoxTitle IsNot Nothing OrElse source.PromptBoxText IsNot Nothing Then target.CreatePromptBox(source.PromptBoxTitle, source.PromptBoxText)
            Sheet.AddValidationData(target)
        End Sub

        ''' <summary>Print_Titles sets the rows repeated on each page ("$1:$3"; empty for none); other names are defined as given.</summary>
        Public Sub SetNamedRange(ByVal range As TXlsNamedRange)
            Dim sh As ISheet = If(range.NameSheetIndex > 0, mvarBook.GetSheetAt(range.NameSheetIndex - 1), Sheet)
            If range.Name = TXlsNamedRange.GetInternalName(InternalNameRange.Print_Titles) Then
                sh.RepeatingRows = If(String.IsNullOrEmpty(range.RangeFormula), Nothing, CellRangeAddress.ValueOf(range.RangeFormula))
                Return
            End If
            Dim name As IName = If(mvarBook.GetName(range.Name), mvarBook.CreateName())
            name.NameName = range.Name
            If range.NameSheetIndex > 0 Then name.SheetIndex = range.NameSheetIndex - 1
            name.RefersToFormula = range.RangeFormula
        End Sub

        Public Property PrintToFit As Boolean
            Get
                Return Sheet.FitToPage
            End Get
            Set(ByVal value As Boolean)
                Sheet.FitToPage = value
            End Set
        End Property

        ''' <summary>Pages down the sheet when printing to fit; 0 for as many as needed.</summary>
        Public Property PrintNumberOfVerticalPages As Integer
            Get
                Return Sheet.PrintSetup.FitHeight
            End Get
            Set(ByVal value As Integer)
                Sheet.PrintSetup.FitHeight = CShort(value)
            End Set
        End Property

#End Region
    End Class

    Public Class TDocumentProperties
        Private ReadOnly mvarProperties As Dictionary(Of String, Object)

        Friend Sub New(ByVal properties As Dictionary(Of String, Object))
            mvarProperties = properties
        End Sub

        ''' <summary>A property the book does not have gives Value Nothing.</summary>
        Public Function GetCustomProperty(ByVal name As String) As TDocumentCustomProperty
            Dim value As Object = Nothing
            mvarProperties.TryGetValue(name, value)
            Return New TDocumentCustomProperty With {.Value = value}
        End Function
    End Class
End Namespace
