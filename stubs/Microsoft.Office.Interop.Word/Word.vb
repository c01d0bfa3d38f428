' Stand-in for Microsoft Word (no Word here): a document keeps its text (paragraphs end in vbCr), header and footer text, tables, variables and fields, saved and opened as plain XML (plain text for .txt); nothing is laid out, printed or converted.
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Namespace Microsoft.Office.Interop.Word

    Public Enum WdHeaderFooterIndex
        wdHeaderFooterPrimary = 1
        wdHeaderFooterFirstPage = 2
        wdHeaderFooterEvenPages = 3
    End Enum
    Public Enum WdPasteDataType
        wdPasteMetafilePicture = 3
        wdPasteBitmap = 4
    End Enum
    Public Enum WdOLEPlacement
        wdInLine = 0
    End Enum
    Public Enum WdParagraphAlignment
        wdAlignParagraphLeft = 0
    End Enum
    Public Enum WdSaveOptions
        wdDoNotSaveChanges = 0
        wdSaveChanges = -1
    End Enum
    Public Enum WdAlertLevel
        wdAlertsNone = 0
        wdAlertsAll = -1
    End Enum
    Public Enum WdRulerStyle
        wdAdjustNone = 0
    End Enum
    Public Enum WdRowHeightRule
        wdRowHeightExactly = 2
    End Enum
    Public Enum WdPrintOutRange
        wdPrintFromTo = 3
    End Enum
    Public Enum WdFieldType
        wdFieldEmpty = -1
        wdFieldDocVariable = 64
    End Enum
    Public Enum WdBreakType
        wdSectionBreakNextPage = 2
    End Enum
    Public Enum WdCollapseDirection
        wdCollapseEnd = 0
        wdCollapseStart = 1
    End Enum
    Public Enum WdConstants
        wdForward = 1073741823
    End Enum
    Public Enum WdFindWrap
        wdFindStop = 0
        wdFindContinue = 1
    End Enum
    Public Enum WdGoToDirection
        wdGoToLast = -1
        wdGoToNext = 2
    End Enum
    Public Enum WdGoToItem
        wdGoToPage = 1
        wdGoToLine = 3
    End Enum
    Public Enum WdListType
        wdListNoNumbering = 0
        wdListBullet = 2
    End Enum
    Public Enum WdMovementType
        wdMove = 0
        wdExtend = 1
    End Enum
    Public Enum WdPreferredWidthType
        wdPreferredWidthAuto = 1
        wdPreferredWidthPoints = 3
    End Enum
    Public Enum WdRecoveryType
        wdPasteDefault = 0
    End Enum
    Public Enum WdReplace
        wdReplaceNone = 0
        wdReplaceOne = 1
        wdReplaceAll = 2
    End Enum
    Public Enum WdStatistic
        wdStatisticWords = 0
        wdStatisticPages = 2
        wdStatisticCharacters = 3
        wdStatisticParagraphs = 4
    End Enum
    Public Enum WdUnderline
        wdUnderlineNone = 0
    End Enum
    Public Enum WdUnits
        wdCharacter = 1
        wdLine = 5
        wdStory = 6
    End Enum
    Public Enum WdViewType
        wdNormalView = 1
        wdPrintView = 3
    End Enum

    ''' <summary>A run of text: the main text of a document, or one header or footer.</summary>
    Friend Class Story
        Public Text As String = vbCr
        Public ReadOnly Fields As New List(Of Field)
        Public Document As Document
    End Class

    Public Class Font
        Public Property Bold As Integer
        Public Property Italic As Integer
        Public Property Underline As WdUnderline
        Public Property Size As Single = 11
        Public Property Name As String = "Calibri"
        Public Property Color As Integer
    End Class

    Public Class ParagraphFormat
        Public Property Alignment As WdParagraphAlignment
        Public Property SpaceBefore As Single
        Public Property SpaceAfter As Single
        Public Property LeftIndent As Single
        Public Property FirstLineIndent As Single
    End Class

    Public Class ListFormat
        Public Property ListType As WdListType
    End Class

    ''' <summary>A field keeps its code; updating a DOCVARIABLE field shows the document variable's value.</summary>
    Public Class Field
        Friend mStory As Story
        Public Property [Type] As WdFieldType = WdFieldType.wdFieldEmpty
        Public ReadOnly Property Code As New Range(Nothing, 0, 0)
        Public Property Result As String = String.Empty
        Public Function Update() As Boolean
            Dim code = Me.Code.Text.Trim()
            If code.StartsWith("DOCVARIABLE", StringComparison.OrdinalIgnoreCase) AndAlso mStory IsNot Nothing AndAlso mStory.Document IsNot Nothing Then
                Dim name = code.Substring(11).Trim().Trim(""""c)
                Dim v = mStory.Document.Variables.Find(name)
                Result = If(v Is Nothing, String.Empty, v.Value)
            End If
            Return True
        End Function
        Public Sub Delete()
            If mStory IsNot Nothing Then mStory.Fields.Remove(Me)
        End Sub
    End Class

    Public Class Fields
        Implements IEnumerable
        Friend mStory As Story
        Public ReadOnly Property Count As Integer
            Get
                Return If(mStory Is Nothing, 0, mStory.Fields.Count)
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Field
            Get
                Return mStory.Fields(index - 1)
            End Get
        End Property
        ''' <summary>
        ''' Always returns 0 and never reports a field that failed to update. In Word, the return
        ''' value is the index of the first field with an error.
        ''' </summary>
        Public Function Update() As Integer
            If mStory IsNot Nothing Then
                For Each f In mStory.Fields
                    f.Update()
                Next
            End If
            Return 0
        End Function
        Public Function Add(range As Range, Optional [type] As Object = Nothing, Optional text As Object = Nothing, Optional preserveFormatting As Object = Nothing) As Field
            Dim f As New Field With {.mStory = mStory, .Type = If([type] Is Nothing, WdFieldType.wdFieldEmpty, CType(CInt([type]), WdFieldType))}
            f.Code.Text = If(f.Type = WdFieldType.wdFieldDocVariable, "DOCVARIABLE ", String.Empty) & If(text Is Nothing, String.Empty, CStr(text))
            mStory.Fields.Add(f)
            f.Update()
            Return f
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return If(mStory Is Nothing, New List(Of Field), mStory.Fields).ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Replacement
        Public Property Text As String = String.Empty
        Public Sub ClearFormatting()
        End Sub
    End Class

    ''' <summary>Finds text in its range; Execute with a replacement changes the text.</summary>
    Public Class Find
        Private ReadOnly mRange As Range
        Friend Sub New(range As Range)
            mRange = range
        End Sub
        Public Property Text As String = String.Empty
        Public Property Forward As Boolean = True
        Public Property Wrap As WdFindWrap = WdFindWrap.wdFindStop
        Public Property MatchCase As Boolean
        Public Property MatchWholeWord As Boolean
        Public Property MatchSoundsLike As Boolean
        Public Property MatchAllWordForms As Boolean
        Public Property MatchWildcards As Boolean
        Public Property Format As Boolean
        Public ReadOnly Property Replacement As New Replacement
        Public ReadOnly Property Found As Boolean
            Get
                Return mFound
            End Get
        End Property
        Private mFound As Boolean
        Public Sub ClearFormatting()
        End Sub
        ''' <summary>
        ''' Only the find text, case matching, wrap, replacement text and replace mode are used.
        ''' Whole word, wildcards, sounds-like, word forms and the other options are ignored, so the
        ''' search is a plain substring search.
        ''' </summary>
        Public Function Execute(Optional findText As Object = Nothing, Optional matchCase As Object = Nothing, Optional matchWholeWord As Object = Nothing, Optional matchWildcards As Object = Nothing, Optional matchSoundsLike As Object = Nothing, Optional matchAllWordForms As Object = Nothing, Optional forward As Object = Nothing, Optional wrap As Object = Nothing, Optional format As Object = Nothing, Optional replaceWith As Object = Nothing, Optional replace As Object = Nothing, Optional matchKashida As Object = Nothing, Optional matchDiacritics As Object = Nothing, Optional matchAlefHamza As Object = Nothing, Optional matchControl As Object = Nothing) As Boolean
            Dim what = If(findText Is Nothing OrElse TypeOf findText Is System.Reflection.Missing, Text, CStr(findText))
            Dim withText = If(replaceWith Is Nothing OrElse TypeOf replaceWith Is System.Reflection.Missing, Replacement.Text, CStr(replaceWith))
            Dim mode = If(replace Is Nothing OrElse TypeOf replace Is System.Reflection.Missing, WdReplace.wdReplaceNone, CType(CInt(replace), WdReplace))
            Dim cmp = If((matchCase IsNot Nothing AndAlso Not TypeOf matchCase Is System.Reflection.Missing AndAlso CBool(matchCase)) OrElse Me.MatchCase, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim story = mRange.mStory
            If what = String.Empty OrElse story Is Nothing Then mFound = False : Return False
            Dim searchEnd = If(mRange.mStart = mRange.mEnd AndAlso Me.Wrap <> WdFindWrap.wdFindStop, story.Text.Length, mRange.mEnd)
            Dim i = story.Text.IndexOf(what, mRange.mStart, Math.Max(0, searchEnd - mRange.mStart), cmp)
            If i < 0 AndAlso (Me.Wrap = WdFindWrap.wdFindContinue OrElse (wrap IsNot Nothing AndAlso Not TypeOf wrap Is System.Reflection.Missing AndAlso CInt(wrap) = WdFindWrap.wdFindContinue)) Then i = story.Text.IndexOf(what, 0, cmp)
            mFound = i >= 0
            If Not mFound Then Return False
            If mode = WdReplace.wdReplaceNone Then
                mRange.mStart = i
                mRange.mEnd = i + what.Length
                Return True
            End If
            Dim last = i
            Do
                story.Text = story.Text.Substring(0, i) & withText & story.Text.Substring(i + what.Length)
                last = i + withText.Length
                If mode = WdReplace.wdReplaceOne Then Exit Do
                i = story.Text.IndexOf(what, last, cmp)
            Loop While i >= 0
            mRange.mStart = last - withText.Length
            mRange.mEnd = last
            Return True
        End Function
    End Class

    ''' <summary>A stretch of a story from Start to End (character positions).</summary>
    Public Class Range
        Friend mStory As Story
        Friend mStart, mEnd As Integer
        Friend Sub New(story As Story, start As Integer, [end] As Integer)
            mStory = If(story, New Story())
            mStart = Math.Max(0, Math.Min(start, mStory.Text.Length))
            mEnd = Math.Max(mStart, Math.Min([end], mStory.Text.Length))
        End Sub
        Public Property Start As Integer
            Get
                Return mStart
            End Get
            Set(value As Integer)
                mStart = value
            End Set
        End Property
        Public Property [End] As Integer
            Get
                Return mEnd
            End Get
            Set(value As Integer)
                mEnd = value
            End Set
        End Property
        Public Property Text As String
            Get
                Return mStory.Text.Substring(mStart, mEnd - mStart)
            End Get
            Set(value As String)
                value = If(value, String.Empty).Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
                mStory.Text = mStory.Text.Substring(0, mStart) & value & mStory.Text.Substring(mEnd)
                mEnd = mStart + value.Length
            End Set
        End Property
        Public ReadOnly Property Document As Document
            Get
                Return mStory.Document
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return If(mStory.Document Is Nothing, Nothing, mStory.Document.mApplication)
            End Get
        End Property
        ''' <summary>
        ''' Each Range object gets its own Font, ParagraphFormat and ListFormat, and setting them
        ''' changes no text. A Duplicate or a fresh Range over the same characters starts with
        ''' default values. In Word, these apply formatting to the text itself.
        ''' </summary>
        Public ReadOnly Property Font As New Font
        Public ReadOnly Property ParagraphFormat As New ParagraphFormat
        Public ReadOnly Property ListFormat As New ListFormat
        Public Property Bold As Integer
            Get
                Return Font.Bold
            End Get
            Set(value As Integer)
                Font.Bold = value
            End Set
        End Property
        Public Property Italic As Integer
            Get
                Return Font.Italic
            End Get
            Set(value As Integer)
                Font.Italic = value
            End Set
        End Property
        Public Property Underline As WdUnderline
            Get
                Return Font.Underline
            End Get
            Set(value As WdUnderline)
                Font.Underline = value
            End Set
        End Property
        Public Property Style As Object
        Public ReadOnly Property Find As Find
            Get
                If mFind Is Nothing Then mFind = New Find(Me)
                Return mFind
            End Get
        End Property
        Private mFind As Find
        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields With {.mStory = mStory}
            End Get
        End Property
        Public ReadOnly Property Duplicate As Range
            Get
                Return New Range(mStory, mStart, mEnd)
            End Get
        End Property
        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return New Paragraphs(mStory, mStart, mEnd)
            End Get
        End Property
        Public ReadOnly Property Characters As Characters
            Get
                Return New Characters(Me)
            End Get
        End Property
        Public ReadOnly Property ShapeRange As New Shapes
        Public ReadOnly Property InlineShapes As New Shapes
        Public ReadOnly Property Tables As Tables
            Get
                Return If(mStory.Document Is Nothing, New Tables(), mStory.Document.mTables)
            End Get
        End Property
        Public Sub Collapse(Optional direction As Object = Nothing)
            If direction IsNot Nothing AndAlso CInt(direction) = WdCollapseDirection.wdCollapseStart Then mEnd = mStart Else mStart = mEnd
        End Sub
        Public Sub InsertAfter(text As String)
            Dim r As New Range(mStory, mEnd, mEnd)
            r.Text = text
            mEnd = r.mEnd
        End Sub
        Public Sub InsertParagraphAfter()
            InsertAfter(vbCr)
        End Sub
        ''' <summary>
        ''' type is ignored: every break is one form feed added after the range, and no new Section
        ''' is created. In Word, a section break adds a section.
        ''' </summary>
        Public Sub InsertBreak(Optional [type] As Object = Nothing)
            InsertAfter(ChrW(12))
        End Sub
        Public Sub InsertFile(fileName As String, Optional range As Object = Nothing, Optional confirmConversions As Object = Nothing, Optional link As Object = Nothing, Optional attachment As Object = Nothing)
            Dim d As New Document()
            d.Load(fileName)
            InsertAfter(d.mBody.Text)
        End Sub
        ''' <summary>
        ''' unit and count are ignored: a collapsed range deletes nothing and returns 0. In Word,
        ''' deleting a collapsed range removes the next character.
        ''' </summary>
        Public Function Delete(Optional unit As Object = Nothing, Optional count As Object = Nothing) As Integer
            Dim n = mEnd - mStart
            Text = String.Empty
            Return n
        End Function
        Public Sub [Select]()
            If Application IsNot Nothing Then Application.Selection.mRange = Me
        End Sub
        ''' <summary>Copies the text to the stand-in clipboard that Paste reads.</summary>
        Public Sub Copy()
            If Application IsNot Nothing Then Application.mClipboard = Text
        End Sub
        Public Sub PasteExcelTable(linkedToExcel As Boolean, wordFormatting As Boolean, rtf As Boolean)
            Paste()
        End Sub
        Public Sub Paste()
            If Application IsNot Nothing Then Text = Application.mClipboard
        End Sub
        Public Sub PasteSpecial(Optional iconIndex As Object = Nothing, Optional link As Object = Nothing, Optional placement As Object = Nothing, Optional displayAsIcon As Object = Nothing, Optional dataType As Object = Nothing, Optional iconFileName As Object = Nothing, Optional iconLabel As Object = Nothing)
            Paste()
        End Sub
        ''' <summary>Extends the end up to (not including) the first of the characters given.</summary>
        Public Function MoveEndUntil(cset As Object, Optional count As Object = Nothing) As Integer
            Dim i = mStory.Text.IndexOfAny(CStr(cset).ToCharArray(), mEnd)
            If i < 0 Then Return 0
            Dim moved = i - mEnd
            mEnd = i
            Return moved
        End Function
    End Class

    Public Class Characters
        Private ReadOnly mRange As Range
        Friend Sub New(range As Range)
            mRange = range
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return mRange.mEnd - mRange.mStart
            End Get
        End Property
        Public ReadOnly Property First As Range
            Get
                Return New Range(mRange.mStory, mRange.mStart, mRange.mStart + 1)
            End Get
        End Property
        Public ReadOnly Property Last As Range
            Get
                Return New Range(mRange.mStory, Math.Max(mRange.mStart, mRange.mEnd - 1), mRange.mEnd)
            End Get
        End Property
    End Class

    Public Class Paragraph
        Friend mRange As Range
        Public ReadOnly Property Range As Range
            Get
                Return mRange
            End Get
        End Property
        Public ReadOnly Property [Next](Optional count As Object = Nothing) As Paragraph
            Get
                Dim i = mRange.mEnd
                If i >= mRange.mStory.Text.Length Then Return Nothing
                Dim j = mRange.mStory.Text.IndexOf(vbCr, i)
                Return New Paragraph With {.mRange = New Range(mRange.mStory, i, If(j < 0, mRange.mStory.Text.Length, j + 1))}
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return mRange.Application
            End Get
        End Property
        Public Property Alignment As WdParagraphAlignment
        Public Property Style As Object
        Public ReadOnly Property Format As New ParagraphFormat
    End Class

    Public Class Paragraphs
        Implements IEnumerable
        Private ReadOnly mStory As Story
        Private ReadOnly mStart, mEnd As Integer
        Friend Sub New(story As Story, start As Integer, [end] As Integer)
            mStory = story : mStart = start : mEnd = [end]
        End Sub
        Private Function List() As List(Of Paragraph)
            Dim result As New List(Of Paragraph)
            Dim s = 0
            For i = 0 To mStory.Text.Length - 1
                If mStory.Text(i) = vbCr Then
                    If i >= mStart AndAlso s <= mEnd Then result.Add(New Paragraph With {.mRange = New Range(mStory, s, i + 1)})
                    s = i + 1
                End If
            Next
            Return result
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Paragraph
            Get
                Return List()(index - 1)
            End Get
        End Property
        Public ReadOnly Property First As Paragraph
            Get
                Return List()(0)
            End Get
        End Property
        Public ReadOnly Property Last As Paragraph
            Get
                Dim l = List()
                Return l(l.Count - 1)
            End Get
        End Property
        ''' <summary>Adds an empty paragraph at the end of the story and returns it.</summary>
        Public Function Add(Optional range As Object = Nothing) As Paragraph
            Dim r As New Range(mStory, mStory.Text.Length, mStory.Text.Length)
            r.Text = vbCr
            Dim l = List()
            Return l(l.Count - 1)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

    Public Class Cell
        Friend mText As New Story
        Friend mRow As Row
        Public ReadOnly Property Range As Range
            Get
                Return New Range(mText, 0, mText.Text.Length)
            End Get
        End Property
        Public Property Width As Single
        ''' <summary>Joins the next cell into this one (text appended, cell removed from the row).</summary>
        Public Sub Merge(mergeTo As Cell)
            mText.Text = mText.Text.TrimEnd(ChrW(13)) & mergeTo.mText.Text
            mRow.mCells.Remove(mergeTo)
        End Sub
        Public Sub [Select]()
        End Sub
    End Class

    Public Class Cells
        Implements IEnumerable
        Friend mRow As Row
        Public ReadOnly Property Count As Integer
            Get
                Return mRow.mCells.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Cell
            Get
                Return mRow.mCells(index - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mRow.mCells.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Row
        Friend ReadOnly mCells As New List(Of Cell)
        Public Property Height As Single = 12
        Public Property HeightRule As WdRowHeightRule
        Public Property HeadingFormat As Integer
        Public ReadOnly Property Cells As Cells
            Get
                Return New Cells With {.mRow = Me}
            End Get
        End Property
    End Class

    Public Class Rows
        Implements IEnumerable
        Friend mTable As Table
        Public ReadOnly Property Count As Integer
            Get
                Return mTable.mRows.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return mTable.mRows(index - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mTable.mRows.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Column
        Public Property Width As Single
        Public Sub SetWidth(columnWidth As Single, rulerStyle As WdRulerStyle)
            Width = columnWidth
        End Sub
    End Class

    Public Class Columns
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Column)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return Items(index - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Table
        Friend ReadOnly mRows As New List(Of Row)
        Friend ReadOnly mColumns As New Columns
        Friend mRange As Range
        Public Property AllowAutoFit As Boolean = True
        Public Property TopPadding As Single
        Public Property BottomPadding As Single
        Public Property LeftPadding As Single
        Public Property RightPadding As Single
        Public Property Spacing As Single
        Public Property PreferredWidth As Single
        Public Property PreferredWidthType As WdPreferredWidthType = WdPreferredWidthType.wdPreferredWidthAuto
        Friend Function AddRow(columnCount As Integer) As Row
            Dim r As New Row()
            For i = 1 To columnCount
                r.mCells.Add(New Cell With {.mRow = r})
            Next
            mRows.Add(r)
            Return r
        End Function
        Public ReadOnly Property Rows As Rows
            Get
                Return New Rows With {.mTable = Me}
            End Get
        End Property
        Public ReadOnly Property Columns As Columns
            Get
                Return mColumns
            End Get
        End Property
        Public ReadOnly Property Range As Range
            Get
                Return mRange
            End Get
        End Property
        Public Sub [Select]()
        End Sub
        ''' <summary>
        ''' Empty here: the table stays in Tables. In Word, Delete removes it from the document.
        ''' </summary>
        Public Sub Delete()
        End Sub
    End Class

    Public Class Tables
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Table)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Table
            Get
                Return Items(index - 1)
            End Get
        End Property
        ''' <summary>
        ''' The table's rows and cells live only in this list, and no table text is written into the
        ''' document at range. In Word, the range is replaced by the table.
        ''' </summary>
        Public Function Add(range As Range, numRows As Integer, numColumns As Integer, Optional defaultTableBehavior As Object = Nothing, Optional autoFitBehavior As Object = Nothing) As Table
            Dim t As New Table With {.mRange = range}
            For i = 1 To numColumns
                t.mColumns.Items.Add(New Column())
            Next
            For i = 1 To numRows
                t.AddRow(numColumns)
            Next
            Items.Add(t)
            Return t
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class TextFrame
        Friend mText As New Story
        Public ReadOnly Property HasText As Integer
            Get
                Return If(mText.Text.Trim(ChrW(13)) = String.Empty, 0, -1)
            End Get
        End Property
        Public ReadOnly Property TextRange As Range
            Get
                Return New Range(mText, 0, mText.Text.Length)
            End Get
        End Property
        Public ReadOnly Property ContainingRange As Range
            Get
                Return TextRange
            End Get
        End Property
    End Class

    ''' <summary>A drawing object; the stand-in's documents hold none unless the code adds them.</summary>
    Public Class Shape
        Friend mShapes As Shapes
        Public Property [Type] As Microsoft.Office.Core.MsoShapeType = Microsoft.Office.Core.MsoShapeType.msoTextBox
        Public Property Top As Single
        Public Property Left As Single
        Public Property Width As Single
        Public Property Height As Single
        Public ReadOnly Property TextFrame As New TextFrame
        Public Sub Activate()
        End Sub
        Public Sub [Select](Optional replace As Object = Nothing)
        End Sub
        Public Sub Delete()
            If mShapes IsNot Nothing Then mShapes.Items.Remove(Me)
        End Sub
    End Class

    Public Class Shapes
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Shape)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As Shape
            Get
                Return Items(CInt(index) - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class HeaderFooter
        Friend ReadOnly mStory As New Story
        Public ReadOnly Property Range As Range
            Get
                Return New Range(mStory, 0, mStory.Text.Length)
            End Get
        End Property
        Public Property Exists As Boolean = True
        Public ReadOnly Property Shapes As New Shapes
    End Class

    Public Class HeadersFooters
        Implements IEnumerable
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return {Item(WdHeaderFooterIndex.wdHeaderFooterPrimary), Item(WdHeaderFooterIndex.wdHeaderFooterFirstPage), Item(WdHeaderFooterIndex.wdHeaderFooterEvenPages)}.GetEnumerator()
        End Function
        Friend ReadOnly Items As New Dictionary(Of Integer, HeaderFooter)
        Friend mDocument As Document
        Default Public ReadOnly Property Item(index As WdHeaderFooterIndex) As HeaderFooter
            Get
                If Not Items.ContainsKey(index) Then
                    Items(index) = New HeaderFooter()
                    Items(index).mStory.Document = mDocument
                End If
                Return Items(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return 3
            End Get
        End Property
    End Class

    Public Class Section
        Friend mDocument As Document
        Public ReadOnly Property Headers As New HeadersFooters
        Public ReadOnly Property Footers As New HeadersFooters
        Public ReadOnly Property Range As Range
            Get
                Return mDocument.Content
            End Get
        End Property
    End Class

    Public Class Sections
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Section)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Section
            Get
                Return Items(index - 1)
            End Get
        End Property
        Public ReadOnly Property First As Section
            Get
                Return Items(0)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Style
        Public Property NameLocal As String = String.Empty
        Public ReadOnly Property Font As New Font
        Public ReadOnly Property ParagraphFormat As New ParagraphFormat
    End Class

    Public Class Styles
        Private ReadOnly Items As New Dictionary(Of String, Style)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>
        ''' Any name creates a new style on first use. In Word, a style name that does not exist
        ''' raises an error.
        ''' </summary>
        Default Public ReadOnly Property Item(index As Object) As Style
            Get
                Dim name = CStr(index)
                If Not Items.ContainsKey(name) Then Items(name) = New Style With {.NameLocal = name}
                Return Items(name)
            End Get
        End Property
    End Class

    Public Class Variable
        Public Property Name As String = String.Empty
        Public Property Value As String = String.Empty
        Friend mVariables As Variables
        Public Sub Delete()
            mVariables.Items.Remove(Me)
        End Sub
    End Class

    Public Class Variables
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Variable)
        Friend Function Find(name As String) As Variable
            Return Items.Find(Function(v) String.Equals(v.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        ''' <summary>
        ''' A name that does not exist adds a variable with an empty value. In Word, reading the
        ''' Value of a missing variable raises an error.
        ''' </summary>
        Default Public ReadOnly Property Item(index As Object) As Variable
            Get
                If TypeOf index Is String Then
                    Dim v = Find(CStr(index))
                    If v Is Nothing Then v = Add(CStr(index), String.Empty)
                    Return v
                End If
                Return Items(CInt(index) - 1)
            End Get
        End Property
        Public Function Add(name As String, Optional value As Object = Nothing) As Variable
            Dim v As New Variable With {.Name = name, .Value = If(value Is Nothing, String.Empty, CStr(value)), .mVariables = Me}
            Items.Add(v)
            Return v
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class View
        Public Property [Type] As WdViewType = WdViewType.wdPrintView
        Public Property ReadingLayout As Boolean
    End Class

    Public Class Pane
        Public ReadOnly Property View As New View
    End Class

    Public Class Window
        Public ReadOnly Property View As New View
        Public ReadOnly Property ActivePane As New Pane
        Public Property WindowState As Integer
        Public Property Visible As Boolean
        Public ReadOnly Property Selection As Selection
            Get
                Return mApplication.Selection
            End Get
        End Property
        Friend mApplication As Application
    End Class

    ''' <summary>The insertion point: typed text goes into the selected range.</summary>
    Public Class Selection
        Friend mApplication As Application
        Friend mRange As Range
        Public Property ExtendMode As Boolean
        Public Property Style As Object
            Get
                Return Current().Style
            End Get
            Set(value As Object)
                Current().Style = value
            End Set
        End Property
        Private Function Current() As Range
            If mRange Is Nothing AndAlso mApplication.ActiveDocument IsNot Nothing Then
                Dim body = mApplication.ActiveDocument.mBody
                ' A selection that has not been placed yet starts just before the body's final
                ' paragraph mark. In Word, a newly opened document puts the insertion point at its
                ' start.
                mRange = New Range(body, body.Text.Length - 1, body.Text.Length - 1)
            End If
            Return If(mRange, New Range(Nothing, 0, 0))
        End Function
        Public ReadOnly Property Range As Range
            Get
                Return Current()
            End Get
        End Property
        Public ReadOnly Property Font As Font
            Get
                Return Current().Font
            End Get
        End Property
        Public ReadOnly Property ParagraphFormat As ParagraphFormat
            Get
                Return Current().ParagraphFormat
            End Get
        End Property
        Public ReadOnly Property Find As Find
            Get
                Return Current().Find
            End Get
        End Property
        Public ReadOnly Property Tables As Tables
            Get
                Return Current().Tables
            End Get
        End Property
        Public Property Text As String
            Get
                Return Current().Text
            End Get
            Set(value As String)
                Current().Text = value
            End Set
        End Property
        Public Sub TypeText(text As String)
            Dim r = Current()
            r.Text = text
            r.Collapse(WdCollapseDirection.wdCollapseEnd)
        End Sub
        Public Sub TypeParagraph()
            TypeText(vbCr)
        End Sub
        Public Sub InsertSymbol(characterNumber As Integer, Optional font As Object = Nothing, Optional unicode As Object = Nothing, Optional bias As Object = Nothing)
            TypeText(ChrW(characterNumber))
        End Sub
        Public Sub InsertBreak(Optional [type] As Object = Nothing)
            TypeText(ChrW(12))
        End Sub
        ''' <summary>
        ''' Returns the current selection range without moving it; all arguments are ignored. In
        ''' Word, GoTo moves to the page, line or other item requested.
        ''' </summary>
        Public Function [GoTo](Optional what As Object = Nothing, Optional which As Object = Nothing, Optional count As Object = Nothing, Optional name As Object = Nothing) As Range
            Return Current()
        End Function
        ''' <summary>
        ''' unit is ignored: this always goes to just before the last paragraph mark of the story.
        ''' In Word, wdLine goes only to the end of the current line.
        ''' </summary>
        Public Function EndKey(Optional unit As Object = Nothing, Optional extend As Object = Nothing) As Integer
            Dim r = Current()
            r.mEnd = Math.Max(0, r.mStory.Text.Length - 1)
            If extend Is Nothing OrElse CInt(extend) = WdMovementType.wdMove Then r.mStart = r.mEnd
            Return 0
        End Function
        Public Function MoveLeft(Optional unit As Object = Nothing, Optional count As Object = Nothing, Optional extend As Object = Nothing) As Integer
            Dim r = Current()
            Dim n = If(count Is Nothing, 1, CInt(count))
            r.mStart = Math.Max(0, r.mStart - n)
            If extend Is Nothing OrElse CInt(extend) = WdMovementType.wdMove Then r.mEnd = r.mStart
            Return n
        End Function
        Public Sub Copy()
            Current().Copy()
        End Sub
        Public Sub CopyAsPicture()
            Current().Copy()
        End Sub
        Public Sub PasteAndFormat(type As WdRecoveryType)
            Current().Paste()
        End Sub
        Public Sub PasteSpecial(Optional iconIndex As Object = Nothing, Optional link As Object = Nothing, Optional placement As Object = Nothing, Optional displayAsIcon As Object = Nothing, Optional dataType As Object = Nothing, Optional iconFileName As Object = Nothing, Optional iconLabel As Object = Nothing)
            Current().Paste()
        End Sub
        Public Sub PasteExcelTable(linkedToExcel As Boolean, wordFormatting As Boolean, rtf As Boolean)
            Current().Paste()
        End Sub
        Public Sub Collapse(Optional direction As Object = Nothing)
            Current().Collapse(direction)
        End Sub
    End Class

    ''' <summary>A document: its text, headers and footers, tables and variables, saved as XML (plain text for .txt).</summary>
    Public Class _Document
        Friend mApplication As Application
        Friend ReadOnly mBody As New Story
        Friend ReadOnly mTables As New Tables
        Friend ReadOnly mSections As New Sections
        Friend ReadOnly mVariables As New Variables
        Friend ReadOnly mShapes As New Shapes
        Friend mFullName As String = String.Empty
        Friend mVBProject As Microsoft.Vbe.Interop.VBProject

        Friend Sub New()
            mBody.Document = DirectCast(Me, Document)
            Dim s As New Section With {.mDocument = DirectCast(Me, Document)}
            s.Headers.mDocument = s.mDocument
            s.Footers.mDocument = s.mDocument
            mSections.Items.Add(s)
        End Sub
        Public Property Saved As Boolean = True
        Public ReadOnly Property Application As Application
            Get
                Return mApplication
            End Get
        End Property
        Public ReadOnly Property Content As Range
            Get
                Return New Range(mBody, 0, mBody.Text.Length)
            End Get
        End Property
        Public Function Range(Optional start As Object = Nothing, Optional [end] As Object = Nothing) As Range
            Return New Range(mBody, If(start Is Nothing, 0, CInt(start)), If([end] Is Nothing, mBody.Text.Length, CInt([end])))
        End Function
        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return New Paragraphs(mBody, 0, mBody.Text.Length)
            End Get
        End Property
        Public ReadOnly Property Characters As Characters
            Get
                Return Content.Characters
            End Get
        End Property
        Public ReadOnly Property Tables As Tables
            Get
                Return mTables
            End Get
        End Property
        Public ReadOnly Property Sections As Sections
            Get
                Return mSections
            End Get
        End Property
        Public ReadOnly Property Variables As Variables
            Get
                Return mVariables
            End Get
        End Property
        Public ReadOnly Property Shapes As Shapes
            Get
                Return mShapes
            End Get
        End Property
        Public ReadOnly Property InlineShapes As New Shapes
        Public ReadOnly Property Styles As New Styles
        ''' <summary>The main text, then each header and footer.</summary>
        Public ReadOnly Property StoryRanges As IEnumerable
            Get
                Dim list As New List(Of Range) From {Content}
                For Each s In mSections.Items
                    For Each hf In s.Headers.Items.Values.Concat(s.Footers.Items.Values)
                        list.Add(hf.Range)
                    Next
                Next
                Return list
            End Get
        End Property
        Public ReadOnly Property ActiveWindow As Window
            Get
                Return mApplication.ActiveWindow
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
        ''' <summary>Pages are not laid out here: one page per form feed, at least one.</summary>
        Public Function ComputeStatistics(statistic As WdStatistic, Optional includeFootnotesAndEndnotes As Object = Nothing) As Integer
            Select Case statistic
                Case WdStatistic.wdStatisticPages : Return mBody.Text.Split(ChrW(12)).Length
                Case WdStatistic.wdStatisticParagraphs : Return Paragraphs.Count
                Case WdStatistic.wdStatisticCharacters : Return mBody.Text.Length
                Case WdStatistic.wdStatisticWords : Return mBody.Text.Split({" "c, ChrW(13)}, StringSplitOptions.RemoveEmptyEntries).Length
            End Select
            Return mBody.Text.Split(ChrW(13)).Length
        End Function
        Public Sub Activate()
            mApplication.mActiveDocument = DirectCast(Me, Document)
        End Sub
        Public Sub UpdateStyles()
        End Sub
        Public Sub PrintPreview()
        End Sub
        ''' <summary>
        ''' Empty here: nothing is printed.
        ''' </summary>
        Public Sub PrintOut(Optional background As Object = Nothing, Optional append As Object = Nothing, Optional range As Object = Nothing, Optional outputFileName As Object = Nothing, Optional from As Object = Nothing, Optional [to] As Object = Nothing, Optional item As Object = Nothing, Optional copies As Object = Nothing, Optional pages As Object = Nothing, Optional pageType As Object = Nothing, Optional printToFile As Object = Nothing, Optional collate As Object = Nothing, Optional fileName As Object = Nothing, Optional activePrinterMacGX As Object = Nothing, Optional manualDuplexPrint As Object = Nothing, Optional printZoomColumn As Object = Nothing, Optional printZoomRow As Object = Nothing, Optional printZoomPaperWidth As Object = Nothing, Optional printZoomPaperHeight As Object = Nothing)
        End Sub
        ''' <summary>
        ''' Empty here: no PDF or XPS file is written. In Word, this exports the document to
        ''' outputFileName.
        ''' </summary>
        Public Sub ExportAsFixedFormat(outputFileName As String, exportFormat As Object, Optional openAfterExport As Boolean = False, Optional optimizeFor As Object = Nothing, Optional range As Object = Nothing, Optional from As Integer = 1, Optional [to] As Integer = 1, Optional item As Object = Nothing, Optional includeDocProps As Boolean = False, Optional keepIRM As Boolean = True, Optional createBookmarks As Object = Nothing, Optional docStructureTags As Boolean = True, Optional bitmapMissingFonts As Boolean = True, Optional useISO19005_1 As Boolean = False)
        End Sub
        Public Sub Save()
            SaveAs(mFullName)
        End Sub
        ''' <summary>
        ''' fileFormat and the other options are ignored: a .txt name gets plain text, and any other
        ''' name gets this stub's own XML. In Word, fileFormat picks the saved format.
        ''' </summary>
        Public Sub SaveAs(Optional fileName As Object = Nothing, Optional fileFormat As Object = Nothing, Optional lockComments As Object = Nothing, Optional password As Object = Nothing, Optional addToRecentFiles As Object = Nothing, Optional writePassword As Object = Nothing, Optional readOnlyRecommended As Object = Nothing, Optional embedTrueTypeFonts As Object = Nothing, Optional saveNativePictureFormat As Object = Nothing, Optional saveFormsData As Object = Nothing, Optional saveAsAOCELetter As Object = Nothing, Optional encoding As Object = Nothing, Optional insertLineBreaks As Object = Nothing, Optional allowSubstitutions As Object = Nothing, Optional lineEnding As Object = Nothing, Optional addBiDiMarks As Object = Nothing)
            Dim f = CStr(fileName)
            If f.EndsWith(".txt", StringComparison.OrdinalIgnoreCase) Then
                IO.File.WriteAllText(f, mBody.Text.Replace(vbCr, vbCrLf))
            Else
                Dim x As New XElement("WordDocument", New XElement("Body", mBody.Text))
                For Each v In mVariables.Items
                    x.Add(New XElement("Variable", New XAttribute("Name", v.Name), v.Value))
                Next
                For Each kv In mSections.Items(0).Headers.Items
                    x.Add(New XElement("Header", New XAttribute("Index", kv.Key), kv.Value.mStory.Text))
                Next
                For Each kv In mSections.Items(0).Footers.Items
                    x.Add(New XElement("Footer", New XAttribute("Index", kv.Key), kv.Value.mStory.Text))
                Next
                For Each t In mTables.Items
                    x.Add(New XElement("Table", t.mRows.Select(Function(r) New XElement("Row", r.mCells.Select(Function(c) New XElement("Cell", c.mText.Text))))))
                Next
                x.Save(f)
            End If
            mFullName = f
            Saved = True
        End Sub
        Friend Sub Load(fileName As String)
            mFullName = fileName
            If fileName.EndsWith(".txt", StringComparison.OrdinalIgnoreCase) Then
                mBody.Text = IO.File.ReadAllText(fileName).Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
                If Not mBody.Text.EndsWith(vbCr) Then mBody.Text &= vbCr
                Return
            End If
            Dim x As XElement = Nothing
            ' A file that is not this stub's XML, or that fails to parse, leaves the document
            ' empty with no error. Word would raise an error for an unreadable file.
            Try
                x = XElement.Load(fileName)
            Catch ex As Exception
            End Try
            If x Is Nothing OrElse x.Name.LocalName <> "WordDocument" Then Return
            mBody.Text = x.<Body>.Value.Replace(vbLf, vbCr)
            For Each v In x.<Variable>
                mVariables.Add(v.@Name, v.Value)
            Next
            For Each h In x.<Header>
                mSections.Items(0).Headers(CType(CInt(h.@Index), WdHeaderFooterIndex)).mStory.Text = h.Value.Replace(vbLf, vbCr)
            Next
            For Each h In x.<Footer>
                mSections.Items(0).Footers(CType(CInt(h.@Index), WdHeaderFooterIndex)).mStory.Text = h.Value.Replace(vbLf, vbCr)
            Next
            For Each xt In x.<Table>
                Dim t = mTables.Add(Content, 0, If(xt.<Row>.Any(), xt.<Row>.First().<Cell>.Count(), 0))
                For Each xr In xt.<Row>
                    Dim r = t.AddRow(xr.<Cell>.Count())
                    Dim i = 0
                    For Each xc In xr.<Cell>
                        r.mCells(i).mText.Text = xc.Value.Replace(vbLf, vbCr)
                        i += 1
                    Next
                Next
            Next
        End Sub
        Public Sub Close(Optional saveChanges As Object = Nothing, Optional originalFormat As Object = Nothing, Optional routeDocument As Object = Nothing)
            ' When saveChanges is omitted, nothing is saved and nothing is asked. Word prompts the
            ' user to save by default.
            If saveChanges IsNot Nothing AndAlso Not TypeOf saveChanges Is System.Reflection.Missing AndAlso CInt(saveChanges) = WdSaveOptions.wdSaveChanges Then Save()
            mApplication.mDocuments.Items.Remove(DirectCast(Me, Document))
            If mApplication.mActiveDocument Is Me Then mApplication.mActiveDocument = Nothing
        End Sub
    End Class

    Public Class Document
        Inherits _Document
    End Class

    Public Class Documents
        Implements IEnumerable
        Friend mApplication As Application
        Friend ReadOnly Items As New List(Of Document)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As Document
            Get
                If TypeOf index Is String Then Return Items.Find(Function(d) String.Equals(d.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                Return Items(CInt(index) - 1)
            End Get
        End Property
        ''' <summary>
        ''' Only the file name is used; the read-only, password, format and visible arguments are
        ''' ignored.
        ''' </summary>
        Public Function Open(fileName As Object, Optional confirmConversions As Object = Nothing, Optional [readOnly] As Object = Nothing, Optional addToRecentFiles As Object = Nothing, Optional passwordDocument As Object = Nothing, Optional passwordTemplate As Object = Nothing, Optional revert As Object = Nothing, Optional writePasswordDocument As Object = Nothing, Optional writePasswordTemplate As Object = Nothing, Optional format As Object = Nothing, Optional encoding As Object = Nothing, Optional visible As Object = Nothing, Optional openAndRepair As Object = Nothing, Optional documentDirection As Object = Nothing, Optional noEncodingDialog As Object = Nothing, Optional xmlTransform As Object = Nothing) As Document
            If Not IO.File.Exists(CStr(fileName)) Then Throw New COMException("This file could not be found.", &H800A1436)
            Dim d As New Document With {.mApplication = mApplication}
            d.Load(CStr(fileName))
            Items.Add(d)
            mApplication.mActiveDocument = d
            Return d
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class _Application
        Friend ReadOnly mDocuments As New Documents
        Friend mActiveDocument As Document
        Friend mClipboard As String = String.Empty
        Private ReadOnly mSelection As New Selection
        Private ReadOnly mWindow As New Window
        Public Sub New()
            mDocuments.mApplication = DirectCast(Me, Application)
            mSelection.mApplication = DirectCast(Me, Application)
            mWindow.mApplication = DirectCast(Me, Application)
        End Sub
        Public Property Visible As Boolean
        Public Property DisplayAlerts As WdAlertLevel = WdAlertLevel.wdAlertsAll
        Public Property ScreenUpdating As Boolean = True
        Public Property ActivePrinter As String = String.Empty
        Public Property PrintPreview As Boolean
        ''' <summary>
        ''' A fixed version string, whatever Word version is installed.
        ''' </summary>
        Public ReadOnly Property Version As String
            Get
                Return "12.0"
            End Get
        End Property
        Public ReadOnly Property Documents As Documents
            Get
                Return mDocuments
            End Get
        End Property
        Public ReadOnly Property ActiveDocument As Document
            Get
                Return If(mActiveDocument, If(mDocuments.Items.Count = 0, Nothing, mDocuments.Items(mDocuments.Items.Count - 1)))
            End Get
        End Property
        Public ReadOnly Property ActiveWindow As Window
            Get
                Return mWindow
            End Get
        End Property
        Public ReadOnly Property Selection As Selection
            Get
                Return mSelection
            End Get
        End Property
        Public Function InchesToPoints(inches As Single) As Single
            Return inches * 72
        End Function
        ''' <summary>
        ''' All documents are dropped without saving, whatever saveChanges says.
        ''' </summary>
        Public Sub Quit(Optional saveChanges As Object = Nothing, Optional originalFormat As Object = Nothing, Optional routeDocument As Object = Nothing)
            mDocuments.Items.Clear()
        End Sub
    End Class

    <ProgId("Word.Application")>
    Public Class Application
        Inherits _Application
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class
End Namespace
