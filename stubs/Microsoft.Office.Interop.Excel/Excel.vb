' Stand-in for Microsoft Excel (no Excel here): workbooks hold sheets, sheets hold cell values, formulas and formats, saved and opened as plain XML (CSV when asked); formulas are kept, not calculated, and nothing is printed; a workbook shown (Application.Visible) is written to the temp folder "Excel".
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum

    Public Enum XlBordersIndex
        xlDiagonalDown = 5
        xlDiagonalUp = 6
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    Public Enum XlFileFormat
        xlCSV = 6
        xlWorkbookNormal = -4143
    End Enum

    Public Enum XlPaperSize
        xlPaperLetter = 1
        xlPaperTabloid = 3
        xlPaperLedger = 4
        xlPaperLegal = 5
    End Enum

    Public Enum XlPasteType
        xlPasteAll = -4104
        xlPasteFormats = -4122
        xlPasteFormulas = -4123
        xlPasteValues = -4163
        xlPasteValuesAndNumberFormats = 12
    End Enum

    Public Enum XlPasteSpecialOperation
        xlPasteSpecialOperationNone = -4142
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlBorderWeight
        xlThin = 2
    End Enum

    Public Enum XlHAlign
        xlHAlignGeneral = 1
        xlHAlignCenter = -4108
        xlHAlignLeft = -4131
    End Enum

    Public Enum XlSheetVisibility
        xlSheetVisible = -1
    End Enum

    Public Enum XlReferenceStyle
        xlA1 = 1
        xlR1C1 = -4150
    End Enum

    Public Enum XlInsertShiftDirection
        xlShiftDown = -4121
    End Enum

    Public Enum XlDeleteShiftDirection
        xlShiftToLeft = -4159
        xlShiftUp = -4162
    End Enum

    Public Enum XlCalculation
        xlCalculationAutomatic = -4105
        xlCalculationManual = -4135
    End Enum

    Public Enum XlSummaryRow
        xlSummaryAbove = 0
        xlSummaryBelow = 1
    End Enum

    Public Class Outline
        Public Property SummaryRow As XlSummaryRow = XlSummaryRow.xlSummaryBelow
    End Class

    Public Class Window
        Public Property SplitRow As Integer
        Public Property SplitColumn As Integer
        Public Property FreezePanes As Boolean
        Public Property Zoom As Object = 100
    End Class

    Public Class WorksheetFunction
        ''' <summary>Counts the cells of the ranges that hold a value or formula.</summary>
        Public Function CountA(arg1 As Object, ParamArray args() As Object) As Double
            Dim n = 0
            ' Only Range arguments are counted here, each only over its used part; Excel's CountA
            ' also counts each non-empty value passed directly, so CountA(1, 2) gives 2 there and
            ' 0 here.
            For Each r In {arg1}.Concat(args).OfType(Of Range)()
                For Each c As Range In r
                    If c.Value IsNot Nothing OrElse CBool(c.HasFormula) Then n += 1
                Next
            Next
            Return n
        End Function
    End Class

    Public Enum Constants
        xlAutomatic = -4105
        xlNone = -4142
    End Enum

    ''' <summary>One cell: its value or formula and its format settings by name.</summary>
    Friend Class CellData
        Public Value As Object
        Public Formula As String
        Public ReadOnly Props As New Dictionary(Of String, Object)
        Public Function Clone() As CellData
            Dim c As New CellData With {.Value = Value, .Formula = Formula}
            For Each kv In Props
                c.Props(kv.Key) = kv.Value
            Next
            Return c
        End Function
    End Class

    Public Class Font
        Private ReadOnly mRange As Range
        Friend Sub New(range As Range)
            mRange = range
        End Sub
        Public Property Bold As Object
            Get
                Return mRange.GetProp("Font.Bold", False)
            End Get
            Set(value As Object)
                mRange.SetProp("Font.Bold", value)
            End Set
        End Property
        Public Property Italic As Object
            Get
                Return mRange.GetProp("Font.Italic", False)
            End Get
            Set(value As Object)
                mRange.SetProp("Font.Italic", value)
            End Set
        End Property
        Public Property Underline As Object
            Get
                Return mRange.GetProp("Font.Underline", Constants.xlNone)
            End Get
            Set(value As Object)
                mRange.SetProp("Font.Underline", value)
            End Set
        End Property
        Public Property Size As Object
            Get
                Return mRange.GetProp("Font.Size", 10.0)
            End Get
            Set(value As Object)
                mRange.SetProp("Font.Size", value)
            End Set
        End Property
        Public Property Name As Object
            Get
                Return mRange.GetProp("Font.Name", "Arial")
            End Get
            Set(value As Object)
                mRange.SetProp("Font.Name", value)
            End Set
        End Property
        Public Property Style As Object
            Get
                Return mRange.GetProp("Font.Style", "Regular")
            End Get
            Set(value As Object)
                mRange.SetProp("Font.Style", value)
            End Set
        End Property
        Public Property Color As Object
            Get
                Return mRange.GetProp("Font.Color", 0)
            End Get
            Set(value As Object)
                mRange.SetProp("Font.Color", value)
            End Set
        End Property
        Public Property ColorIndex As Object
            Get
                Return mRange.GetProp("Font.ColorIndex", Constants.xlAutomatic)
            End Get
            Set(value As Object)
                mRange.SetProp("Font.ColorIndex", value)
            End Set
        End Property
    End Class

    Public Class Interior
        Private ReadOnly mRange As Range
        Friend Sub New(range As Range)
            mRange = range
        End Sub
        Public Property Color As Object
            Get
                Return mRange.GetProp("Interior.Color", 16777215)
            End Get
            Set(value As Object)
                mRange.SetProp("Interior.Color", value)
            End Set
        End Property
        Public Property ColorIndex As Object
            Get
                Return mRange.GetProp("Interior.ColorIndex", Constants.xlNone)
            End Get
            Set(value As Object)
                mRange.SetProp("Interior.ColorIndex", value)
            End Set
        End Property
        Public Property Pattern As Object
            Get
                Return mRange.GetProp("Interior.Pattern", Constants.xlNone)
            End Get
            Set(value As Object)
                mRange.SetProp("Interior.Pattern", value)
            End Set
        End Property
    End Class

    Public Class Border
        Private ReadOnly mRange As Range
        Private ReadOnly mKey As String
        Friend Sub New(range As Range, index As Integer)
            mRange = range
            mKey = "Border" & index & "."
        End Sub
        Public Property LineStyle As Object
            Get
                Return mRange.GetProp(mKey & "LineStyle", XlLineStyle.xlLineStyleNone)
            End Get
            Set(value As Object)
                mRange.SetProp(mKey & "LineStyle", value)
            End Set
        End Property
        Public Property Weight As Object
            Get
                Return mRange.GetProp(mKey & "Weight", XlBorderWeight.xlThin)
            End Get
            Set(value As Object)
                mRange.SetProp(mKey & "Weight", value)
            End Set
        End Property
        Public Property ColorIndex As Object
            Get
                Return mRange.GetProp(mKey & "ColorIndex", Constants.xlAutomatic)
            End Get
            Set(value As Object)
                mRange.SetProp(mKey & "ColorIndex", value)
            End Set
        End Property
        Public Property Color As Object
            Get
                Return mRange.GetProp(mKey & "Color", 0)
            End Get
            Set(value As Object)
                mRange.SetProp(mKey & "Color", value)
            End Set
        End Property
    End Class

    Public Class Borders
        Private ReadOnly mRange As Range
        Friend Sub New(range As Range)
            mRange = range
        End Sub
        Default Public ReadOnly Property Item(index As XlBordersIndex) As Border
            Get
                Return New Border(mRange, index)
            End Get
        End Property
        Public Property LineStyle As Object
            Get
                Return Item(XlBordersIndex.xlEdgeTop).LineStyle
            End Get
            Set(value As Object)
                For i = 7 To 12
                    Item(CType(i, XlBordersIndex)).LineStyle = value
                Next
            End Set
        End Property
    End Class

    ''' <summary>A rectangle of cells on a sheet (rows and columns from 1).</summary>
    Public Class Range
        Implements IEnumerable
        Friend ReadOnly mSheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        Friend Const MaxRow As Integer = 1048576
        Friend Const MaxColumn As Integer = 16384

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            mSheet = sheet
            Me.R1 = Math.Min(r1, r2) : Me.R2 = Math.Max(r1, r2)
            Me.C1 = Math.Min(c1, c2) : Me.C2 = Math.Max(c1, c2)
        End Sub

        ' ---- cell store access ----
        Private Function LastRow() As Integer
            Return Math.Min(R2, Math.Max(R1, mSheet.MaxUsedRow()))
        End Function
        Private Function LastColumn() As Integer
            Return Math.Min(C2, Math.Max(C1, mSheet.MaxUsedColumn()))
        End Function
        ''' <summary>
        ''' Only the range's first cell is read, so a range with mixed settings reports the first
        ''' cell's setting, where Excel gives Null.
        ''' </summary>
        Friend Function GetProp(name As String, defaultValue As Object) As Object
            Dim c = mSheet.GetCell(R1, C1, False)
            Dim v As Object = Nothing
            If c IsNot Nothing AndAlso c.Props.TryGetValue(name, v) Then Return v
            Return defaultValue
        End Function
        ''' <summary>
        ''' Cells past the sheet's last used row and column get no setting: on an empty sheet
        ''' Range("A1:C3").Font.Bold = True marks only A1, while Excel formats all nine cells.
        ''' </summary>
        Friend Sub SetProp(name As String, value As Object)
            For r = R1 To LastRow()
                For c = C1 To LastColumn()
                    mSheet.GetCell(r, c, True).Props(name) = value
                Next
            Next
        End Sub

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return mSheet
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return mSheet
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return mSheet.Application
            End Get
        End Property
        Public ReadOnly Property Row As Integer
            Get
                Return R1
            End Get
        End Property
        Public ReadOnly Property Column As Integer
            Get
                Return C1
            End Get
        End Property
        ''' <summary>"R" or "C" when taken as Rows or Columns: Count then counts rows or columns.</summary>
        Friend mCountBy As String
        ''' <summary>
        ''' A count beyond Integer.MaxValue, as for a whole sheet's Cells, is capped at
        ''' Integer.MaxValue here, where Excel's Count raises an overflow error and CountLarge gives
        ''' the full count.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                If mCountBy = "R" Then Return R2 - R1 + 1
                If mCountBy = "C" Then Return C2 - C1 + 1
                Return CInt(Math.Min(CLng(R2 - R1 + 1) * (C2 - C1 + 1), Integer.MaxValue))
            End Get
        End Property

        ''' <summary>The value of the first cell, or a 1-based 2-D array for a larger range.</summary>
        Public Property Value(Optional rangeValueDataType As Object = Nothing) As Object
            Get
                ' A larger range yields only its used part: with B2 as the last used cell,
                ' Range("A1:D4").Value is a 2 by 2 array here but 4 by 4 in Excel; a formula cell
                ' reads as Nothing, not its result.
                If R1 = R2 AndAlso C1 = C2 Then
                    Dim c = mSheet.GetCell(R1, C1, False)
                    Return If(c Is Nothing, Nothing, c.Value)
                End If
                Dim lr = LastRow(), lc = LastColumn()
                Dim a = CType(Array.CreateInstance(GetType(Object), {lr - R1 + 1, lc - C1 + 1}, {1, 1}), Object(,))
                For r = R1 To lr
                    For c = C1 To lc
                        Dim cd = mSheet.GetCell(r, c, False)
                        If cd IsNot Nothing Then a(r - R1 + 1, c - C1 + 1) = cd.Value
                    Next
                Next
                Return a
            End Get
            Set(value As Object)
                ' An array smaller than the range leaves the remaining cells unchanged here, where
                ' Excel fills them with #N/A.
                If TypeOf value Is Array AndAlso DirectCast(value, Array).Rank = 2 Then
                    Dim a = DirectCast(value, Array)
                    For i = 0 To a.GetLength(0) - 1
                        For j = 0 To a.GetLength(1) - 1
                            If R1 + i <= R2 AndAlso C1 + j <= C2 Then SetValue(R1 + i, C1 + j, a.GetValue(a.GetLowerBound(0) + i, a.GetLowerBound(1) + j))
                        Next
                    Next
                    Return
                End If
                ' A single value reaches only cells up to the last used row and column: on an
                ' empty sheet Range("A1:A5").Value = 0 sets A1 alone, where Excel sets all five.
                For r = R1 To If(R1 = R2, R1, LastRow())
                    For c = C1 To If(C1 = C2, C1, LastColumn())
                        SetValue(r, c, value)
                    Next
                Next
            End Set
        End Property
        Private Sub SetValue(r As Integer, c As Integer, value As Object)
            Dim cd = mSheet.GetCell(r, c, True)
            If TypeOf value Is String AndAlso CStr(value).StartsWith("=") Then
                cd.Formula = CStr(value)
                cd.Value = Nothing
            Else
                cd.Formula = Nothing
                cd.Value = If(TypeOf value Is DBNull, Nothing, value)
            End If
        End Sub
        Public Property Value2 As Object
            Get
                Return Value
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property
        Public Property Formula As Object
            Get
                Dim c = mSheet.GetCell(R1, C1, False)
                If c Is Nothing Then Return String.Empty
                If c.Formula IsNot Nothing Then Return c.Formula
                Return If(c.Value Is Nothing, String.Empty, Convert.ToString(c.Value, CultureInfo.InvariantCulture))
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property
        Public Property FormulaR1C1 As Object
            Get
                Return Formula
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property
        ''' <summary>
        ''' The value becomes text by the current culture, ignoring NumberFormat, and a multi-cell
        ''' range gives an empty string; Excel shows the cell as formatted and gives Null when the
        ''' cells differ.
        ''' </summary>
        Public ReadOnly Property Text As Object
            Get
                Dim v = Value
                Return If(v Is Nothing OrElse TypeOf v Is Array, String.Empty, Convert.ToString(v))
            End Get
        End Property
        Public ReadOnly Property HasFormula As Object
            Get
                Dim c = mSheet.GetCell(R1, C1, False)
                Return c IsNot Nothing AndAlso c.Formula IsNot Nothing
            End Get
        End Property

        ' ---- sub-ranges ----
        ''' <summary>A cell relative to this range (row, column from 1); a single index counts along the rows.</summary>
        Default Public Property Item(rowIndex As Object, Optional columnIndex As Object = Nothing) As Object
            Get
                If columnIndex Is Nothing Then
                    Dim i = CInt(rowIndex) - 1
                    Dim w = C2 - C1 + 1
                    Return New Range(mSheet, R1 + i \ w, C1 + i Mod w, R1 + i \ w, C1 + i Mod w)
                End If
                Dim col = If(TypeOf columnIndex Is String, Worksheet.ColumnNumber(CStr(columnIndex)), CInt(columnIndex))
                Return New Range(mSheet, R1 + CInt(rowIndex) - 1, C1 + col - 1, R1 + CInt(rowIndex) - 1, C1 + col - 1)
            End Get
            Set(value As Object)
                DirectCast(Item(rowIndex, columnIndex), Range).Value = If(TypeOf value Is Range, DirectCast(value, Range).Value, value)
            End Set
        End Property
        Public ReadOnly Property Cells As Range
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property Rows(Optional index As Object = Nothing) As Range
            Get
                If index Is Nothing Then Return New Range(mSheet, R1, C1, R2, C2) With {.mCountBy = "R"}
                Return New Range(mSheet, R1 + CInt(index) - 1, C1, R1 + CInt(index) - 1, C2)
            End Get
        End Property
        Public ReadOnly Property Columns(Optional index As Object = Nothing) As Range
            Get
                If index Is Nothing Then Return New Range(mSheet, R1, C1, R2, C2) With {.mCountBy = "C"}
                Return New Range(mSheet, R1, C1 + CInt(index) - 1, R2, C1 + CInt(index) - 1)
            End Get
        End Property
        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(mSheet, R1, 1, R2, MaxColumn)
            End Get
        End Property
        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(mSheet, 1, C1, MaxRow, C2)
            End Get
        End Property
        Public ReadOnly Property MergeArea As Range
            Get
                For Each m In mSheet.Merged
                    If m.R1 <= R1 AndAlso R1 <= m.R2 AndAlso m.C1 <= C1 AndAlso C1 <= m.C2 Then Return m
                Next
                Return New Range(mSheet, R1, C1, R1, C1)
            End Get
        End Property
        Public ReadOnly Property MergeCells As Object
            Get
                Return mSheet.Merged.Exists(Function(m) m.R1 <= R1 AndAlso R1 <= m.R2 AndAlso m.C1 <= C1 AndAlso C1 <= m.C2)
            End Get
        End Property
        Public Sub UnMerge()
            mSheet.Merged.RemoveAll(Function(m) m.R1 <= R1 AndAlso R1 <= m.R2 AndAlso m.C1 <= C1 AndAlso C1 <= m.C2)
        End Sub
        ''' <summary>
        ''' Enumeration stops at the used area as well: For Each over A1:A10 on an empty sheet
        ''' visits only A1, while Excel visits all ten cells.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim list As New List(Of Range)
            For r = R1 To LastRow()
                For c = C1 To LastColumn()
                    list.Add(New Range(mSheet, r, c, r, c))
                Next
            Next
            Return list.GetEnumerator()
        End Function

        Public ReadOnly Property Address(Optional rowAbsolute As Object = Nothing, Optional columnAbsolute As Object = Nothing, Optional referenceStyle As Object = Nothing, Optional external As Object = Nothing, Optional relativeTo As Object = Nothing) As String
            Get
                ' External and relativeTo are ignored: Excel prefixes the book and sheet when
                ' external is True and gives bracketed offsets in R1C1 style with relativeTo; this
                ' stub always gives absolute row and column numbers.
                Dim rAbs = rowAbsolute Is Nothing OrElse CBool(rowAbsolute), cAbs = columnAbsolute Is Nothing OrElse CBool(columnAbsolute)
                Dim r1c1 = referenceStyle IsNot Nothing AndAlso CInt(referenceStyle) = XlReferenceStyle.xlR1C1
                Dim one = Function(r As Integer, c As Integer) If(r1c1, "R" & r & "C" & c, If(cAbs, "$", "") & Worksheet.ColumnLetters(c) & If(rAbs, "$", "") & r)
                Return one(R1, C1) & If(R1 = R2 AndAlso C1 = C2, "", ":" & one(R2, C2))
            End Get
        End Property
        Public ReadOnly Property AddressLocal(Optional rowAbsolute As Object = Nothing, Optional columnAbsolute As Object = Nothing, Optional referenceStyle As Object = Nothing, Optional external As Object = Nothing, Optional relativeTo As Object = Nothing) As String
            Get
                Return Address(rowAbsolute, columnAbsolute, referenceStyle)
            End Get
        End Property

        ' ---- formats ----
        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property
        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property
        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property
        Public Property NumberFormat As Object
            Get
                Return GetProp("NumberFormat", "General")
            End Get
            Set(value As Object)
                SetProp("NumberFormat", value)
            End Set
        End Property
        Public Property HorizontalAlignment As Object
            Get
                Return GetProp("HorizontalAlignment", XlHAlign.xlHAlignGeneral)
            End Get
            Set(value As Object)
                SetProp("HorizontalAlignment", value)
            End Set
        End Property
        Public Property VerticalAlignment As Object
            Get
                Return GetProp("VerticalAlignment", -4107)
            End Get
            Set(value As Object)
                SetProp("VerticalAlignment", value)
            End Set
        End Property
        Public Property WrapText As Object
            Get
                Return GetProp("WrapText", False)
            End Get
            Set(value As Object)
                SetProp("WrapText", value)
            End Set
        End Property
        Public Property Orientation As Object
            Get
                Return GetProp("Orientation", 0)
            End Get
            Set(value As Object)
                SetProp("Orientation", value)
            End Set
        End Property
        Public Property ColumnWidth As Object
            Get
                Dim w As Double
                Return If(mSheet.ColumnWidths.TryGetValue(C1, w), w, 8.43)
            End Get
            Set(value As Object)
                ' Widths are set only up to the last used column, so Columns("A:Z").ColumnWidth on
                ' a sheet using only A and B widens A and B alone; Excel sets every column of the
                ' range.
                For c = C1 To Math.Min(C2, Math.Max(C1, mSheet.MaxUsedColumn()))
                    mSheet.ColumnWidths(c) = CDbl(value)
                Next
            End Set
        End Property
        Public Property RowHeight As Object
            Get
                Dim h As Double
                Return If(mSheet.RowHeights.TryGetValue(R1, h), h, 12.75)
            End Get
            Set(value As Object)
                ' Row heights here, and the Height sum below, stop at the last used row; Excel
                ' applies and sums every row of the range.
                For r = R1 To LastRow()
                    mSheet.RowHeights(r) = CDbl(value)
                Next
            End Set
        End Property
        ''' <summary>Width in points (about 5.25 points a character).</summary>
        Public ReadOnly Property Width As Object
            Get
                Dim total As Double
                For c = C1 To Math.Min(C2, C1 + 255)
                    total += CDbl(New Range(mSheet, 1, c, 1, c).ColumnWidth) * 5.25
                Next
                Return total
            End Get
        End Property
        Public ReadOnly Property Height As Object
            Get
                Dim total As Double
                For r = R1 To LastRow()
                    total += CDbl(New Range(mSheet, r, 1, r, 1).RowHeight)
                Next
                Return total
            End Get
        End Property
        Public Property Hidden As Object
            Get
                Return If(C1 = 1 AndAlso C2 = MaxColumn, mSheet.HiddenRows.Contains(R1), mSheet.HiddenColumns.Contains(C1))
            End Get
            Set(value As Object)
                ' A range that is neither whole rows nor whole columns changes nothing here, and
                ' whole rows are hidden only up to the last used row; Excel raises an error for
                ' the first and hides every row given.
                For r = R1 To If(C1 = 1 AndAlso C2 = MaxColumn, LastRow(), R1 - 1)
                    If CBool(value) Then mSheet.HiddenRows.Add(r) Else mSheet.HiddenRows.Remove(r)
                Next
                For c = C1 To If(R1 = 1 AndAlso R2 = MaxRow, Math.Min(C2, Math.Max(C1, mSheet.MaxUsedColumn())), C1 - 1)
                    If CBool(value) Then mSheet.HiddenColumns.Add(c) Else mSheet.HiddenColumns.Remove(c)
                Next
            End Set
        End Property
        ''' <summary>Filters are a view setting; the stand-in records the filtered area only.</summary>
        Public Function AutoFilter(Optional field As Object = Nothing, Optional criteria1 As Object = Nothing, Optional [operator] As Object = Nothing, Optional criteria2 As Object = Nothing, Optional visibleDropDown As Object = Nothing) As Object
            mSheet.AutoFilterRange = Me
            Return Nothing
        End Function
        ''' <summary>Copies the top row's values and formulas into the rows below it.</summary>
        Public Function FillDown() As Object
            ' Formulas are copied as written, where Excel shifts relative references (=A1 filled
            ' from B1 becomes =A2 in B2), and rows past the last used row are not filled, so a
            ' lone B1 fills nothing.
            For c = C1 To LastColumn()
                Dim top = mSheet.GetCell(R1, c, False)
                For r = R1 + 1 To LastRow()
                    If top Is Nothing Then mSheet.Cells_.Remove(Worksheet.Key(r, c)) Else mSheet.Cells_(Worksheet.Key(r, c)) = top.Clone()
                Next
            Next
            Return Nothing
        End Function
        Public Function AutoFit() As Object
            Return Nothing
        End Function
        Public Function Group(Optional start As Object = Nothing, Optional [end] As Object = Nothing, Optional by As Object = Nothing, Optional periods As Object = Nothing) As Object
            Return Nothing
        End Function

        ' ---- editing ----
        Public Function [Select]() As Object
            mSheet.Workbook.mApplication.mSelection = Me
            Return Nothing
        End Function
        Public Function ClearContents() As Object
            For r = R1 To LastRow()
                For c = C1 To LastColumn()
                    Dim cd = mSheet.GetCell(r, c, False)
                    If cd IsNot Nothing Then cd.Value = Nothing : cd.Formula = Nothing
                Next
            Next
            Return Nothing
        End Function
        ''' <summary>Copies to a destination, or to the stand-in clipboard that Paste and PasteSpecial read.</summary>
        Public Function Copy(Optional destination As Object = Nothing) As Object
            If destination Is Nothing Then
                mSheet.Workbook.mApplication.mClipboard = Me
            Else
                DirectCast(destination, Range).PasteFrom(Me, XlPasteType.xlPasteAll)
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Operation, skipBlanks and transpose are ignored here; Excel applies them.
        ''' </summary>
        Public Function PasteSpecial(Optional paste As XlPasteType = XlPasteType.xlPasteAll, Optional operation As Object = Nothing, Optional skipBlanks As Object = Nothing, Optional transpose As Object = Nothing) As Object
            Dim source = mSheet.Workbook.mApplication.mClipboard
            If source IsNot Nothing Then PasteFrom(source, paste)
            Return Nothing
        End Function
        ''' <summary>
        ''' Formulas are pasted as written, without the reference shift Excel makes; only the
        ''' source's used area is copied; and a full paste leaves on the target any format setting
        ''' the source cell lacks, where Excel replaces the target's formats.
        ''' </summary>
        Friend Sub PasteFrom(source As Range, paste As XlPasteType)
            Dim lr = Math.Min(source.R2, Math.Max(source.R1, source.mSheet.MaxUsedRow()))
            Dim lc = Math.Min(source.C2, Math.Max(source.C1, source.mSheet.MaxUsedColumn()))
            Dim copies As New List(Of Tuple(Of Integer, Integer, CellData))
            For r = source.R1 To lr
                For c = source.C1 To lc
                    Dim cd = source.mSheet.GetCell(r, c, False)
                    copies.Add(Tuple.Create(r - source.R1, c - source.C1, If(cd Is Nothing, New CellData(), cd.Clone())))
                Next
            Next
            For Each t In copies
                Dim target = mSheet.GetCell(R1 + t.Item1, C1 + t.Item2, True)
                If paste <> XlPasteType.xlPasteFormats Then target.Value = t.Item3.Value : target.Formula = If(paste = XlPasteType.xlPasteValues OrElse paste = XlPasteType.xlPasteValuesAndNumberFormats, Nothing, t.Item3.Formula)
                If paste = XlPasteType.xlPasteAll OrElse paste = XlPasteType.xlPasteFormats Then
                    For Each kv In t.Item3.Props
                        target.Props(kv.Key) = kv.Value
                    Next
                ElseIf paste = XlPasteType.xlPasteValuesAndNumberFormats AndAlso t.Item3.Props.ContainsKey("NumberFormat") Then
                    target.Props("NumberFormat") = t.Item3.Props("NumberFormat")
                End If
            Next
        End Sub
        Private ReadOnly Property IsWholeRows As Boolean
            Get
                Return C1 = 1 AndAlso C2 = MaxColumn
            End Get
        End Property
        ''' <summary>
        ''' Only cell contents and formats move; column widths, row heights, hidden rows and columns
        ''' and formula references stay as they are, all of which Excel updates. With shift omitted,
        ''' a partial range shifts right here, where Excel chooses by its shape.
        ''' </summary>
        Public Function Insert(Optional shift As Object = Nothing, Optional copyOrigin As Object = Nothing) As Object
            If IsWholeRows OrElse (shift IsNot Nothing AndAlso CInt(shift) = XlInsertShiftDirection.xlShiftDown) Then
                mSheet.ShiftRows(R1, R2 - R1 + 1, If(IsWholeRows, 1, C1), If(IsWholeRows, MaxColumn, C2))
            Else
                mSheet.ShiftColumns(C1, C2 - C1 + 1, R1, R2)
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' As with Insert, only cell data moves, and with shift omitted a partial range shifts
        ''' left, where Excel chooses by its shape.
        ''' </summary>
        Public Function Delete(Optional shift As Object = Nothing) As Object
            If IsWholeRows OrElse (shift IsNot Nothing AndAlso CInt(shift) = XlDeleteShiftDirection.xlShiftUp) Then
                mSheet.ShiftRows(R1, -(R2 - R1 + 1), If(IsWholeRows, 1, C1), If(IsWholeRows, MaxColumn, C2))
            Else
                mSheet.ShiftColumns(C1, -(C2 - C1 + 1), R1, R2)
            End If
            Return Nothing
        End Function
    End Class

    Public Class PageSetup
        Public Property Orientation As XlPageOrientation = XlPageOrientation.xlPortrait
        Public Property PaperSize As XlPaperSize = XlPaperSize.xlPaperLetter
        Public Property PrintArea As String = String.Empty
        Public Property PrintTitleRows As String = String.Empty
        Public Property PrintTitleColumns As String = String.Empty
        Public Property PrintGridlines As Boolean
        Public Property CenterHorizontally As Boolean
        Public Property FitToPagesTall As Object = 1
        Public Property FitToPagesWide As Object = 1
        Public Property Zoom As Object = 100
        Public Property TopMargin As Double = 72
        Public Property BottomMargin As Double = 72
        Public Property LeftMargin As Double = 54
        Public Property RightMargin As Double = 54
        Public Property LeftHeader As String = String.Empty
        Public Property CenterHeader As String = String.Empty
        Public Property RightHeader As String = String.Empty
        Public Property LeftFooter As String = String.Empty
        Public Property CenterFooter As String = String.Empty
        Public Property RightFooter As String = String.Empty
        Public ReadOnly Property RightHeaderPicture As New Graphic
    End Class

    Public Class Graphic
        Public Property Filename As String = String.Empty
        Public Property Height As Single
        Public Property Width As Single
    End Class

    ''' <summary>The drawing objects of a sheet; the stand-in keeps none.</summary>
    Public Class Shapes
        Implements IEnumerable
        Public ReadOnly Property Count As Integer
            Get
                Return 0
            End Get
        End Property
        Public Sub SelectAll()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New List(Of Object)().GetEnumerator()
        End Function
    End Class

    Public Class _Worksheet
        Friend mWorkbook As Workbook
        Friend ReadOnly Cells_ As New Dictionary(Of Long, CellData)
        Friend ReadOnly ColumnWidths As New Dictionary(Of Integer, Double)
        Friend ReadOnly RowHeights As New Dictionary(Of Integer, Double)
        Friend ReadOnly HiddenRows As New HashSet(Of Integer)
        Friend ReadOnly HiddenColumns As New HashSet(Of Integer)
        Friend ReadOnly Merged As New List(Of Range)
        Public Property Name As String = "Sheet1"
        Public Property Visible As XlSheetVisibility = XlSheetVisibility.xlSheetVisible
        Public ReadOnly Property PageSetup As New PageSetup
        Public ReadOnly Property Shapes As New Shapes
        Public ReadOnly Property Outline As New Outline
        Friend AutoFilterRange As Global.Microsoft.Office.Interop.Excel.Range

        Friend Shared Function Key(r As Integer, c As Integer) As Long
            Return CLng(r) * 100000L + c
        End Function
        Friend Function GetCell(r As Integer, c As Integer, create As Boolean) As CellData
            Dim cd As CellData = Nothing
            If Not Cells_.TryGetValue(Key(r, c), cd) AndAlso create Then
                cd = New CellData()
                Cells_(Key(r, c)) = cd
            End If
            Return cd
        End Function
        Friend Function MaxUsedRow() As Integer
            Return If(Cells_.Count = 0, 1, CInt(Cells_.Keys.Max() \ 100000L))
        End Function
        Friend Function MaxUsedColumn() As Integer
            Return If(Cells_.Count = 0, 1, Cells_.Keys.Max(Function(k) CInt(k Mod 100000L)))
        End Function
        ''' <summary>Moves the cells of columns c1..c2 from row 'fromRow' down by 'count' (up when negative).</summary>
        Friend Sub ShiftRows(fromRow As Integer, count As Integer, c1 As Integer, c2 As Integer)
            Dim moved = Cells_.Where(Function(kv) kv.Key \ 100000L >= fromRow AndAlso kv.Key Mod 100000L >= c1 AndAlso kv.Key Mod 100000L <= c2).ToList()
            For Each kv In moved
                Cells_.Remove(kv.Key)
            Next
            For Each kv In moved
                Dim r = CInt(kv.Key \ 100000L)
                If count < 0 AndAlso r < fromRow - count Then Continue For
                Cells_(Key(r + count, CInt(kv.Key Mod 100000L))) = kv.Value
            Next
        End Sub
        Friend Sub ShiftColumns(fromColumn As Integer, count As Integer, r1 As Integer, r2 As Integer)
            Dim moved = Cells_.Where(Function(kv) kv.Key Mod 100000L >= fromColumn AndAlso kv.Key \ 100000L >= r1 AndAlso kv.Key \ 100000L <= r2).ToList()
            For Each kv In moved
                Cells_.Remove(kv.Key)
            Next
            For Each kv In moved
                Dim c = CInt(kv.Key Mod 100000L)
                If count < 0 AndAlso c < fromColumn - count Then Continue For
                Cells_(Key(CInt(kv.Key \ 100000L), c + count)) = kv.Value
            Next
        End Sub

        Friend Shared Function ColumnLetters(c As Integer) As String
            Dim s = String.Empty
            While c > 0
                s = ChrW(AscW("A"c) + (c - 1) Mod 26) & s
                c = (c - 1) \ 26
            End While
            Return s
        End Function
        Friend Shared Function ColumnNumber(letters As String) As Integer
            Dim n = 0
            For Each ch In letters.ToUpperInvariant()
                n = n * 26 + (AscW(ch) - AscW("A"c) + 1)
            Next
            Return n
        End Function
        ''' <summary>Reads "A1", "$B$2", "A1:C3", "A:C" or "1:3".</summary>
        Friend Function ParseRange(address As String) As Global.Microsoft.Office.Interop.Excel.Range
            ' Defined names and sheet-qualified addresses such as Sheet1!A1 match no part of the
            ' pattern, so the result runs from A1 to the sheet's last cell, where Excel resolves
            ' the name or raises an error.
            Dim parts = address.Replace("$", "").Split(":"c)
            Dim first = ParseCell(parts(0), True), last = ParseCell(parts(parts.Length - 1), False)
            Return New Global.Microsoft.Office.Interop.Excel.Range(DirectCast(Me, Worksheet), first.Item1, first.Item2, last.Item1, last.Item2)
        End Function
        Private Shared Function ParseCell(s As String, isStart As Boolean) As Tuple(Of Integer, Integer)
            Dim m = System.Text.RegularExpressions.Regex.Match(s.Trim(), "^([A-Za-z]*)(\d*)$")
            Dim letters = m.Groups(1).Value, digits = m.Groups(2).Value
            Dim c = If(letters = "", If(isStart, 1, Global.Microsoft.Office.Interop.Excel.Range.MaxColumn), ColumnNumber(letters))
            Dim r = If(digits = "", If(isStart, 1, Global.Microsoft.Office.Interop.Excel.Range.MaxRow), CInt(digits))
            Return Tuple.Create(r, c)
        End Function

        Public ReadOnly Property Parent As Object
            Get
                Return mWorkbook
            End Get
        End Property
        Public ReadOnly Property Workbook As Workbook
            Get
                Return mWorkbook
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return mWorkbook.mApplication
            End Get
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return mWorkbook.Worksheets.Items.IndexOf(DirectCast(Me, Worksheet)) + 1
            End Get
        End Property
        Public ReadOnly Property Cells As Global.Microsoft.Office.Interop.Excel.Range
            Get
                Return New Global.Microsoft.Office.Interop.Excel.Range(DirectCast(Me, Worksheet), 1, 1, Global.Microsoft.Office.Interop.Excel.Range.MaxRow, Global.Microsoft.Office.Interop.Excel.Range.MaxColumn)
            End Get
        End Property
        Public ReadOnly Property Range(cell1 As Object, Optional cell2 As Object = Nothing) As Global.Microsoft.Office.Interop.Excel.Range
            Get
                Dim a = If(TypeOf cell1 Is Range, DirectCast(cell1, Global.Microsoft.Office.Interop.Excel.Range), ParseRange(CStr(cell1)))
                If cell2 Is Nothing Then Return a
                Dim b = If(TypeOf cell2 Is Range, DirectCast(cell2, Global.Microsoft.Office.Interop.Excel.Range), ParseRange(CStr(cell2)))
                Return New Global.Microsoft.Office.Interop.Excel.Range(DirectCast(Me, Worksheet), Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2))
            End Get
        End Property
        Public ReadOnly Property Rows(Optional index As Object = Nothing) As Global.Microsoft.Office.Interop.Excel.Range
            Get
                If index Is Nothing Then Return Cells
                If TypeOf index Is String Then Return ParseRange(CStr(index))
                Return New Global.Microsoft.Office.Interop.Excel.Range(DirectCast(Me, Worksheet), CInt(index), 1, CInt(index), Global.Microsoft.Office.Interop.Excel.Range.MaxColumn)
            End Get
        End Property
        Public ReadOnly Property Columns(Optional index As Object = Nothing) As Global.Microsoft.Office.Interop.Excel.Range
            Get
                If index Is Nothing Then Return Cells
                If TypeOf index Is String Then Return ParseRange(CStr(index))
                Return New Global.Microsoft.Office.Interop.Excel.Range(DirectCast(Me, Worksheet), 1, CInt(index), Global.Microsoft.Office.Interop.Excel.Range.MaxRow, CInt(index))
            End Get
        End Property
        ''' <summary>From A1 to the last cell that holds something.</summary>
        Public ReadOnly Property UsedRange As Global.Microsoft.Office.Interop.Excel.Range
            Get
                ' Always begins at A1, while Excel's UsedRange begins at the first used cell, so
                ' data only in B3:C4 gives A1:C4 here and B3:C4 in Excel.
                Return New Global.Microsoft.Office.Interop.Excel.Range(DirectCast(Me, Worksheet), 1, 1, MaxUsedRow(), MaxUsedColumn())
            End Get
        End Property
        Public Sub Activate()
            mWorkbook.mActiveSheet = DirectCast(Me, Worksheet)
            mWorkbook.mApplication.mActiveWorkbook = mWorkbook
        End Sub
        Public Sub [Select](Optional replace As Object = Nothing)
            Activate()
        End Sub
        ''' <summary>
        ''' No prompt and no check: even the last visible sheet is removed here, where Excel refuses
        ''' to delete it.
        ''' </summary>
        Public Sub Delete()
            mWorkbook.Worksheets.Items.Remove(DirectCast(Me, Worksheet))
            If mWorkbook.mActiveSheet Is Me Then mWorkbook.mActiveSheet = Nothing
        End Sub
        ''' <summary>
        ''' Hidden rows and columns, merged areas, page setup and the autofilter area are not
        ''' copied; Excel copies the whole sheet.
        ''' </summary>
        Friend Function CloneTo(target As Workbook) As Worksheet
            Dim ws As New Worksheet With {.mWorkbook = target, .Name = Name, .Visible = Visible}
            For Each kv In Cells_
                ws.Cells_(kv.Key) = kv.Value.Clone()
            Next
            For Each kv In ColumnWidths
                ws.ColumnWidths(kv.Key) = kv.Value
            Next
            For Each kv In RowHeights
                ws.RowHeights(kv.Key) = kv.Value
            Next
            Return ws
        End Function
        ''' <summary>Copies the sheet before or after another sheet, or into a new workbook when neither is given.</summary>
        Public Sub Copy(Optional before As Object = Nothing, Optional after As Object = Nothing)
            PlaceCopy(CloneTo(Nothing), before, after)
        End Sub
        Public Sub Move(Optional before As Object = Nothing, Optional after As Object = Nothing)
            Dim ws = DirectCast(Me, Worksheet)
            mWorkbook.Worksheets.Items.Remove(ws)
            PlaceCopy(ws, before, after)
        End Sub
        Private Sub PlaceCopy(ws As Worksheet, before As Object, after As Object)
            Dim anchor = TryCast(If(IsMissing(before), after, before), Worksheet)
            Dim target As Workbook
            If anchor Is Nothing Then
                target = mWorkbook.mApplication.Workbooks.NewWorkbook(0)
            Else
                target = anchor.mWorkbook
            End If
            ws.mWorkbook = target
            ws.Name = target.Worksheets.UniqueName(ws.Name)
            Dim i = If(anchor Is Nothing, target.Worksheets.Items.Count, target.Worksheets.Items.IndexOf(anchor) + If(IsMissing(before), 1, 0))
            target.Worksheets.Items.Insert(i, ws)
            ws.Activate()
        End Sub
        Private Shared Function IsMissing(o As Object) As Boolean
            Return o Is Nothing OrElse TypeOf o Is System.Reflection.Missing
        End Function
        ''' <summary>Pastes the stand-in clipboard at the selected cell.</summary>
        Public Sub Paste(Optional destination As Object = Nothing, Optional link As Object = Nothing)
            Dim source = Application.mClipboard
            If source Is Nothing Then Return
            Dim target = If(TryCast(destination, Global.Microsoft.Office.Interop.Excel.Range), If(Application.mSelection IsNot Nothing AndAlso Application.mSelection.mSheet Is Me, Application.mSelection, New Global.Microsoft.Office.Interop.Excel.Range(DirectCast(Me, Worksheet), 1, 1, 1, 1)))
            target.PasteFrom(source, XlPasteType.xlPasteAll)
        End Sub
        Public Sub PrintOut(Optional from As Object = Nothing, Optional [to] As Object = Nothing, Optional copies As Object = Nothing, Optional preview As Object = Nothing, Optional activePrinter As Object = Nothing, Optional printToFile As Object = Nothing, Optional collate As Object = Nothing, Optional prToFileName As Object = Nothing)
        End Sub
        ''' <summary>No PDF or XPS is made here.</summary>
        Public Sub ExportAsFixedFormat([type] As Object, Optional filename As Object = Nothing, Optional quality As Object = Nothing, Optional includeDocProperties As Object = Nothing, Optional ignorePrintAreas As Object = Nothing, Optional from As Object = Nothing, Optional [to] As Object = Nothing, Optional openAfterPublish As Object = Nothing, Optional fixedFormatExtClassPtr As Object = Nothing)
        End Sub
    End Class

    Public Class Worksheet
        Inherits _Worksheet
    End Class

    Public Class Sheets
        Implements IEnumerable
        Friend mWorkbook As Workbook
        Friend ReadOnly Items As New List(Of Worksheet)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As Object
            Get
                If TypeOf index Is String Then
                    Dim ws = Items.Find(Function(x) String.Equals(x.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                    If ws Is Nothing Then Throw New COMException("Subscript out of range", &H8002000B)
                    Return ws
                End If
                Return Items(CInt(index) - 1)
            End Get
        End Property
        Friend Function UniqueName(name As String) As String
            If Not Items.Exists(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase)) Then Return name
            Dim n = 2
            While Items.Exists(Function(x) String.Equals(x.Name, name & " (" & n & ")", StringComparison.OrdinalIgnoreCase))
                n += 1
            End While
            Return name & " (" & n & ")"
        End Function
        ''' <summary>
        ''' Count and type are ignored, so each call adds one worksheet; Excel adds count sheets.
        ''' </summary>
        Public Function Add(Optional before As Object = Nothing, Optional after As Object = Nothing, Optional count As Object = Nothing, Optional [type] As Object = Nothing) As Object
            Dim ws As New Worksheet With {.mWorkbook = mWorkbook}
            Dim n = Items.Count + 1
            While Items.Exists(Function(x) x.Name = "Sheet" & n)
                n += 1
            End While
            ws.Name = "Sheet" & n
            Dim anchorBefore = TryCast(before, Worksheet), anchorAfter = TryCast(after, Worksheet)
            If anchorBefore IsNot Nothing Then
                Items.Insert(Items.IndexOf(anchorBefore), ws)
            ElseIf anchorAfter IsNot Nothing Then
                Items.Insert(Items.IndexOf(anchorAfter) + 1, ws)
            Else
                Items.Insert(If(mWorkbook.mActiveSheet Is Nothing, 0, Math.Max(0, Items.IndexOf(mWorkbook.mActiveSheet))), ws)
            End If
            ws.Activate()
            Return ws
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>A workbook: its sheets, saved as XML (or CSV) and opened from that XML or CSV.</summary>
    Public Class _Workbook
        Friend mApplication As Application
        Friend mActiveSheet As Worksheet
        Friend mFullName As String = String.Empty
        Friend mVBProject As Microsoft.Vbe.Interop.VBProject
        Friend ReadOnly mSheets As New Sheets
        Public Property Saved As Boolean = True

        Public ReadOnly Property Worksheets As Sheets
            Get
                mSheets.mWorkbook = DirectCast(Me, Workbook)
                Return mSheets
            End Get
        End Property
        Public ReadOnly Property Sheets As Sheets
            Get
                Return Worksheets
            End Get
        End Property
        Public ReadOnly Property ActiveSheet As Object
            Get
                If mActiveSheet Is Nothing AndAlso mSheets.Items.Count > 0 Then mActiveSheet = mSheets.Items(0)
                Return mActiveSheet
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return mApplication
            End Get
        End Property
        Public ReadOnly Property FullName As String
            Get
                Return mFullName
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(mFullName.Replace("\"c, "/"c))
            End Get
        End Property
        Public ReadOnly Property Path As String
            Get
                Dim i = mFullName.Replace("\"c, "/"c).LastIndexOf("/"c)
                Return If(i < 0, String.Empty, mFullName.Substring(0, i))
            End Get
        End Property
        Public ReadOnly Property VBProject As Microsoft.Vbe.Interop.VBProject
            Get
                If mVBProject Is Nothing Then mVBProject = New Microsoft.Vbe.Interop.VBProject()
                Return mVBProject
            End Get
        End Property
        Public ReadOnly Property HasVBProject As Boolean
            Get
                Return mVBProject IsNot Nothing AndAlso mVBProject.VBComponents.Count > 0
            End Get
        End Property
        Public Sub Activate()
            mApplication.mActiveWorkbook = DirectCast(Me, Workbook)
        End Sub

        Public Sub Save()
            SaveAs(mFullName)
        End Sub
        ''' <summary>
        ''' An existing file is overwritten without a prompt, and the CSV format is not remembered,
        ''' so a later Save writes XML; Excel keeps the CSV format and, with DisplayAlerts on, asks
        ''' before overwriting.
        ''' </summary>
        Public Sub SaveAs(Optional filename As Object = Nothing, Optional fileFormat As Object = Nothing, Optional password As Object = Nothing, Optional writeResPassword As Object = Nothing, Optional readOnlyRecommended As Object = Nothing, Optional createBackup As Object = Nothing, Optional accessMode As Object = Nothing, Optional conflictResolution As Object = Nothing, Optional addToMru As Object = Nothing, Optional textCodepage As Object = Nothing, Optional textVisualLayout As Object = Nothing, Optional local As Object = Nothing)
            WriteFile(CStr(filename), fileFormat IsNot Nothing AndAlso Not TypeOf fileFormat Is System.Reflection.Missing AndAlso CInt(fileFormat) = XlFileFormat.xlCSV)
            mFullName = CStr(filename)
            Saved = True
        End Sub
        Public Sub SaveCopyAs(Optional filename As Object = Nothing)
            WriteFile(CStr(filename), False)
        End Sub
        ''' <summary>
        ''' Without saveChanges True the workbook closes unsaved and unasked; Excel asks whether to
        ''' save a changed workbook when alerts are on.
        ''' </summary>
        Public Sub Close(Optional saveChanges As Object = Nothing, Optional filename As Object = Nothing, Optional routeWorkbook As Object = Nothing)
            If saveChanges IsNot Nothing AndAlso Not TypeOf saveChanges Is System.Reflection.Missing AndAlso CBool(saveChanges) Then
                SaveAs(If(filename Is Nothing OrElse TypeOf filename Is System.Reflection.Missing, mFullName, filename))
            End If
            mApplication.Workbooks.Items.Remove(DirectCast(Me, Workbook))
            If mApplication.mActiveWorkbook Is Me Then mApplication.mActiveWorkbook = Nothing
        End Sub
        Public Sub PrintOut(Optional from As Object = Nothing, Optional [to] As Object = Nothing, Optional copies As Object = Nothing, Optional preview As Object = Nothing, Optional activePrinter As Object = Nothing, Optional printToFile As Object = Nothing, Optional collate As Object = Nothing, Optional prToFileName As Object = Nothing)
        End Sub

        Private Sub WriteFile(fileName As String, csv As Boolean)
            ' Fields hold the stored value in invariant form, not the text as formatted, and a
            ' formula cell gives an empty field; Excel writes each cell as it is displayed,
            ' formula results included.
            If csv Then
                Dim ws = DirectCast(ActiveSheet, Worksheet)
                Dim lines As New List(Of String)
                For r = 1 To If(ws.Cells_.Count = 0, 0, ws.MaxUsedRow())
                    Dim fields As New List(Of String)
                    For c = 1 To ws.MaxUsedColumn()
                        Dim cd = ws.GetCell(r, c, False)
                        Dim s = If(cd Is Nothing OrElse cd.Value Is Nothing, String.Empty, Convert.ToString(cd.Value, CultureInfo.InvariantCulture))
                        fields.Add(If(s.IndexOfAny({","c, """"c, ControlChars.Lf}) >= 0, """" & s.Replace("""", """""") & """", s))
                    Next
                    lines.Add(String.Join(",", fields))
                Next
                IO.File.WriteAllLines(fileName, lines)
                Return
            End If
            Dim x As New XElement("Workbook")
            For Each ws In mSheets.Items
                Dim xs As New XElement("Worksheet", New XAttribute("Name", ws.Name), New XAttribute("Visible", CInt(ws.Visible)))
                For Each kv In ws.ColumnWidths
                    xs.Add(New XElement("Column", New XAttribute("C", kv.Key), New XAttribute("Width", kv.Value.ToString(CultureInfo.InvariantCulture))))
                Next
                For Each kv In ws.RowHeights
                    xs.Add(New XElement("Row", New XAttribute("R", kv.Key), New XAttribute("Height", kv.Value.ToString(CultureInfo.InvariantCulture))))
                Next
                For Each kv In ws.Cells_.OrderBy(Function(k) k.Key)
                    Dim xc As New XElement("Cell", New XAttribute("R", kv.Key \ 100000L), New XAttribute("C", kv.Key Mod 100000L))
                    If kv.Value.Formula IsNot Nothing Then xc.Add(New XAttribute("F", kv.Value.Formula))
                    If kv.Value.Value IsNot Nothing Then
                        xc.Add(New XAttribute("T", Type.GetTypeCode(kv.Value.Value.GetType()).ToString()), New XAttribute("V", Convert.ToString(kv.Value.Value, CultureInfo.InvariantCulture)))
                    End If
                    For Each p In kv.Value.Props
                        xc.Add(New XElement("P", New XAttribute("N", p.Key), Convert.ToString(p.Value, CultureInfo.InvariantCulture)))
                    Next
                    xs.Add(xc)
                Next
                x.Add(xs)
            Next
            x.Save(fileName)
        End Sub

        Friend Sub Load(fileName As String)
            mFullName = fileName
            If fileName.EndsWith(".csv", StringComparison.OrdinalIgnoreCase) Then
                Dim ws = DirectCast(Worksheets.Add(), Worksheet)
                ws.Name = IO.Path.GetFileNameWithoutExtension(fileName)
                Using parser As New FileIO.TextFieldParser(fileName)
                    parser.SetDelimiters(",")
                    parser.HasFieldsEnclosedInQuotes = True
                    Dim r = 0
                    While Not parser.EndOfData
                        r += 1
                        Dim fields = parser.ReadFields()
                        For c = 0 To fields.Length - 1
                            ' Numbers become Double and all else stays text; Excel also turns text
                            ' that reads as a date into a date.
                            If fields(c) <> String.Empty Then ws.GetCell(r, c + 1, True).Value = If(IsNumeric(fields(c)), CObj(Double.Parse(fields(c), CultureInfo.InvariantCulture)), fields(c))
                        Next
                    End While
                End Using
                Return
            End If
            Dim x As XElement = Nothing
            Try
                x = XElement.Load(fileName)
            Catch ex As Exception
            End Try
            ' A file that is not this stub's XML, such as a workbook saved by Excel, opens as one
            ' empty sheet instead of its contents, where Excel would read it or raise an error.
            If x Is Nothing OrElse x.Name.LocalName <> "Workbook" Then
                Worksheets.Add()
                Return
            End If
            For Each xs In x.<Worksheet>
                Dim ws As New Worksheet With {.mWorkbook = DirectCast(Me, Workbook), .Name = xs.@Name, .Visible = CType(CInt(xs.@Visible), XlSheetVisibility)}
                For Each xcw In xs.<Column>
                    ws.ColumnWidths(CInt(xcw.@C)) = Double.Parse(xcw.@Width, CultureInfo.InvariantCulture)
                Next
                For Each xrh In xs.<Row>
                    ws.RowHeights(CInt(xrh.@R)) = Double.Parse(xrh.@Height, CultureInfo.InvariantCulture)
                Next
                For Each xc In xs.<Cell>
                    Dim cd = ws.GetCell(CInt(xc.@R), CInt(xc.@C), True)
                    cd.Formula = xc.@F
                    If xc.@T IsNot Nothing Then
                        Dim tc = CType([Enum].Parse(GetType(TypeCode), xc.@T), TypeCode)
                        cd.Value = If(tc = TypeCode.DateTime, CObj(Date.Parse(xc.@V, CultureInfo.InvariantCulture)), Convert.ChangeType(xc.@V, tc, CultureInfo.InvariantCulture))
                    End If
                    ' Format settings come back as strings, so after a save and reopen Font.Bold
                    ' gives "True" rather than True as Excel would.
                    For Each p In xc.<P>
                        cd.Props(p.@N) = p.Value
                    Next
                Next
                mSheets.Items.Add(ws)
            Next
        End Sub
    End Class

    Public Class Workbook
        Inherits _Workbook
    End Class

    Public Class Workbooks
        Implements IEnumerable
        Friend mApplication As Application
        Friend ReadOnly Items As New List(Of Workbook)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As Workbook
            Get
                ' An unknown name gives Nothing here, where Excel raises a COMException.
                If TypeOf index Is String Then Return Items.Find(Function(w) String.Equals(w.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                Return Items(CInt(index) - 1)
            End Get
        End Property
        Friend Function NewWorkbook(sheetCount As Integer) As Workbook
            Dim wb As New Workbook With {.mApplication = mApplication}
            wb.mFullName = "Book" & (Items.Count + 1)
            For i = 1 To sheetCount
                DirectCast(wb.Worksheets.Add(After:=If(wb.mSheets.Items.Count = 0, Nothing, wb.mSheets.Items(wb.mSheets.Items.Count - 1))), Worksheet).Name = "Sheet" & i
            Next
            wb.mActiveSheet = If(sheetCount = 0, Nothing, wb.mSheets.Items(0))
            Items.Add(wb)
            mApplication.mActiveWorkbook = wb
            Return wb
        End Function
        ''' <summary>A new workbook: a copy of the template file's sheets, or three empty sheets.</summary>
        Public Function Add(Optional template As Object = Nothing) As Workbook
            ' Any non-string template, including the constant xlWBATWorksheet, gives three sheets
            ' here; Excel makes a one-sheet workbook for xlWBATWorksheet and otherwise takes the
            ' count from SheetsInNewWorkbook.
            If template Is Nothing OrElse TypeOf template Is System.Reflection.Missing OrElse Not TypeOf template Is String Then Return NewWorkbook(3)
            Dim wb = Open(CStr(template))
            wb.mFullName = IO.Path.GetFileNameWithoutExtension(CStr(template).Replace("\"c, "/"c)) & "1"
            Return wb
        End Function
        ''' <summary>
        ''' ReadOnly, password, format and delimiter are ignored, so a CSV is always split on
        ''' commas.
        ''' </summary>
        Public Function Open(filename As String, Optional updateLinks As Object = Nothing, Optional [readOnly] As Object = Nothing, Optional format As Object = Nothing, Optional password As Object = Nothing, Optional writeResPassword As Object = Nothing, Optional ignoreReadOnlyRecommended As Object = Nothing, Optional origin As Object = Nothing, Optional delimiter As Object = Nothing, Optional editable As Object = Nothing, Optional notify As Object = Nothing, Optional converter As Object = Nothing, Optional addToMru As Object = Nothing, Optional local As Object = Nothing, Optional corruptLoad As Object = Nothing) As Workbook
            If Not IO.File.Exists(filename) Then Throw New COMException("'" & filename & "' could not be found.", &H800A03EC)
            Dim wb As New Workbook With {.mApplication = mApplication}
            wb.Load(filename)
            Items.Add(wb)
            mApplication.mActiveWorkbook = wb
            Return wb
        End Function
        Public Sub Close()
            Items.Clear()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class _Application
        Friend mWorkbooks As New Workbooks
        Friend mActiveWorkbook As Workbook
        Friend mSelection As Range
        Friend mClipboard As Range
        Public Sub New()
            mWorkbooks.mApplication = DirectCast(Me, Application)
        End Sub
        Private mVisible As Boolean
        ''' <summary>Made visible, each open workbook is written (as SaveCopyAs writes it) to the temp folder "Excel", where the user opens it.</summary>
        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(value As Boolean)
                mVisible = value
                If Not value Then Return
                Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "Excel")
                IO.Directory.CreateDirectory(folder)
                For Each wb In mWorkbooks.Items
                    wb.SaveCopyAs(IO.Path.Combine(folder, IO.Path.GetFileNameWithoutExtension(wb.Name) & ".xml"))
                Next
            End Set
        End Property
        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public Property Interactive As Boolean = True
        Public Property UserControl As Boolean
        Public Property EnableEvents As Boolean = True
        Public Property CutCopyMode As Object = False
        Public Property Calculation As XlCalculation = XlCalculation.xlCalculationAutomatic
        Public Property ReferenceStyle As XlReferenceStyle = XlReferenceStyle.xlA1
        Public Property ActivePrinter As String = String.Empty
        ''' <summary>
        ''' Always 12.0 here; Excel reports its installed version.
        ''' </summary>
        Public ReadOnly Property Version As String
            Get
                Return "12.0"
            End Get
        End Property
        Public ReadOnly Property Hwnd As Integer
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return mWorkbooks
            End Get
        End Property
        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return If(mActiveWorkbook, If(mWorkbooks.Items.Count = 0, Nothing, mWorkbooks.Items(mWorkbooks.Items.Count - 1)))
            End Get
        End Property
        Public ReadOnly Property ActiveSheet As Object
            Get
                Dim wb = ActiveWorkbook
                Return If(wb Is Nothing, Nothing, wb.ActiveSheet)
            End Get
        End Property
        Public ReadOnly Property ActiveWindow As New Window
        Public ReadOnly Property WorksheetFunction As New WorksheetFunction
        Public Function InchesToPoints(inches As Double) As Double
            Return inches * 72
        End Function
        ''' <summary>
        ''' Nothing until a range's Select runs, and a sheet's Select leaves it unchanged; in Excel
        ''' a fresh sheet's Selection is its cell A1.
        ''' </summary>
        Public ReadOnly Property Selection As Object
            Get
                Return mSelection
            End Get
        End Property
        ''' <summary>Macros inside workbooks do not run here.</summary>
        Public Function Run(Optional macro As Object = Nothing, Optional arg1 As Object = Nothing, Optional arg2 As Object = Nothing, Optional arg3 As Object = Nothing, Optional arg4 As Object = Nothing, Optional arg5 As Object = Nothing) As Object
            Return Nothing
        End Function
        Public Sub Quit()
            mWorkbooks.Items.Clear()
        End Sub
    End Class

    <ProgId("Excel.Application")>
    Public Class Application
        Inherits _Application
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class
End Namespace
