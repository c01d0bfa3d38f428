' Stand-in for Microsoft Visio (no Visio here): documents hold pages, masters, shapes, sections, rows, cells and text, saved and opened as plain XML; nothing is drawn or printed.
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Namespace Microsoft.Office.Interop.Visio

    Public Enum VisSectionIndices As Short
        visSectionObject = 1
        visSectionCharacter = 3
        visSectionParagraph = 4
        visSectionTab = 5
        visSectionScratch = 6
        visSectionConnectionPts = 7
        visSectionControls = 9
        visSectionFirstComponent = 10
        visSectionLastComponent = 237
        visSectionAction = 240
        visSectionUser = 242
        visSectionProp = 243
    End Enum

    Public Enum VisRowIndices As Short
        visRowCharacter = 0
        visRowComponent = 0
        visRowXFormOut = 1
        visRowLine = 2
        visRowFill = 3
        visRowText = 11
        visRowTextXForm = 12
        visRowLast = -2
    End Enum

    Public Enum VisCellIndices As Short
        visX = 0
        visY = 1
        visXFormPinX = 0
        visXFormPinY = 1
        visXFormWidth = 2
        visXFormHeight = 3
        visXFormLocPinX = 4
        visXFormLocPinY = 5
        visXFormAngle = 6
        visCharacterFont = 0
        visCharacterStyle = 2
        visCharacterSize = 7
        visSpaceLine = 3
        visHorzAlign = 6
        visTxtBlkLeftMargin = 0
        visTxtBlkRightMargin = 1
        visTxtBlkVerticalAlign = 4
        visCompNoFill = 0
        visCompNoLine = 1
        visCompNoShow = 2
        visFillPattern = 2
        visLinePattern = 2
        visCustPropsInvis = 6
    End Enum

    Public Enum VisRowTags As Short
        visTagComponent = 137
        visTagMoveTo = 138
        visTagLineTo = 139
        visTagArcTo = 140
        visTagEllipticalArcTo = 144
        visTagEllipse = 143
        visTagDefault = 0
    End Enum

    Public Enum VisOpenSaveArgs As Short
        visOpenCopy = 1
        visOpenDontList = 8
        visSavePrevNone = 0
    End Enum

    Public Enum VisPaperSizes
        visPaperSizeLetter = 1
    End Enum

    Public Enum VisSpatialRelationCodes
        visSpatialOverlap = 1
    End Enum

    Public Enum VisSelectArgs As Short
        visDeselect = 1
        visSelect = 2
    End Enum

    Public Enum VisUniqueIDArgs As Short
        visGetOrMakeGUID = 1
        visDeleteGUID = 2
    End Enum

    Public Enum VisInsertObjArgs
        visInsertIcon = 16
    End Enum

    Public Enum VisDocVersions
        visVersion60 = 393216
        visVersion110 = 720896
    End Enum

    Public Enum VisExistsFlags As Short
        visExistsAnywhere = 1
    End Enum

    Public Enum VisStatCodes As Short
        visStatNormal = 0
        visStatDeleted = 1
    End Enum

    Public Enum VisWinTypes As Short
        visDrawing = 1
    End Enum

    Public Enum VisOnComponentEnterCodes
        visComponentStateModal = 1
    End Enum

    Public Enum VisWindowStates
        visWSMaximized = 16
    End Enum

    ''' <summary>A cell keeps the formula it is given; its results are read back from that formula.</summary>
    Public Class IVCell
        Friend mShape As Shape
        Friend mRow As Row
        Friend mName As String
        Private mFormula As String = "0"

        ''' <summary>
        ''' Any text is stored, so a formula that Visio would reject with a syntax error is kept
        ''' here and later reads as 0 through ResultIU.
        ''' </summary>
        Public Property Formula As String
            Get
                Return mFormula
            End Get
            Set(value As String)
                mFormula = If(value, String.Empty)
                ' A plain number in local syntax (the current culture's decimal separator) is kept in universal syntax.
                Dim d As Double
                If Double.TryParse(mFormula.Trim().TrimStart("="c), Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, d) Then mFormula = mFormula.Replace(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
            End Set
        End Property
        Public Property FormulaU As String
            Get
                Return Formula
            End Get
            Set(value As String)
                Formula = value
            End Set
        End Property
        Public Property FormulaForce As String
            Get
                Return Formula
            End Get
            Set(value As String)
                Formula = value
            End Set
        End Property
        Public Property FormulaForceU As String
            Get
                Return Formula
            End Get
            Set(value As String)
                Formula = value
            End Set
        End Property

        ''' <summary>
        ''' The units argument is ignored, so Result always equals ResultIU, whereas Visio converts
        ''' the value to the units asked for.
        ''' </summary>
        Public Property Result(Optional units As Object = Nothing) As Double
            Get
                Return ResultIU
            End Get
            Set(value As Double)
                ResultIU = value
            End Set
        End Property
        ''' <summary>
        ''' The getter does not evaluate the formula: Conversion.Val reads the leading number of its
        ''' text, so "=5 mm" gives 5 with no unit conversion and "=Width*2" gives 0. Visio evaluates
        ''' the formula and returns the value in internal units (inches). The setter writes the bare
        ''' number as the new formula.
        ''' </summary>
        Public Property ResultIU As Double
            Get
                Dim s = mFormula.Trim().TrimStart("="c)
                If s.StartsWith("""") Then Return 0
                If String.Equals(s, "TRUE", StringComparison.OrdinalIgnoreCase) Then Return 1
                Return Conversion.Val(s)
            End Get
            Set(value As Double)
                mFormula = value.ToString(Globalization.CultureInfo.InvariantCulture)
            End Set
        End Property
        ''' <summary>
        ''' Both arguments are ignored and the value is always truncated, so 2.7 gives 2 and -2.7
        ''' gives -2, whereas Visio rounds when the round argument is nonzero.
        ''' </summary>
        Public Property ResultInt(Optional units As Object = Nothing, Optional round As Object = Nothing) As Integer
            Get
                Return CInt(Math.Truncate(ResultIU))
            End Get
            Set(value As Integer)
                ResultIU = value
            End Set
        End Property
        ''' <summary>
        ''' Returns the formula text itself: a quoted string is unquoted (a formula "a""b" in quotes
        ''' gives a"b) and TRUE or FALSE is uppercased. Visio returns the evaluated result,
        ''' formatted in the given units, while here "=Width*2" yields Width*2.
        ''' </summary>
        Public ReadOnly Property ResultStr(Optional units As Object = Nothing) As String
            Get
                Dim s = mFormula.Trim().TrimStart("="c)
                If s.Length >= 2 AndAlso s.StartsWith("""") AndAlso s.EndsWith("""") Then Return s.Substring(1, s.Length - 2).Replace("""""", """")
                If String.Equals(s, "TRUE", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(s, "FALSE", StringComparison.OrdinalIgnoreCase) Then Return s.ToUpper()
                Return s
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property
        Public ReadOnly Property LocalName As String
            Get
                Return mName
            End Get
        End Property
        Public ReadOnly Property RowName As String
            Get
                Return If(mRow Is Nothing, String.Empty, mRow.Name)
            End Get
        End Property
        Public ReadOnly Property Shape As Shape
            Get
                Return mShape
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return mShape.Application
            End Get
        End Property
        ''' <summary>Gluing records the target cell's formula reference; nothing is routed.</summary>
        Public Sub GlueTo(target As IVCell)
            Formula = "PAR(PNT(" & target.mShape.NameID & "!" & target.Name & "))"
        End Sub
    End Class

    Public Class Cell
        Inherits IVCell
    End Class

    Public Class IVRow
        Friend mName As String = String.Empty
        Friend Cells As New Dictionary(Of Integer, Cell)
        Public Property Tag As Short
        Public Property Name As String
            Get
                Return mName
            End Get
            Set(value As String)
                mName = value
            End Set
        End Property
        Public ReadOnly Property NameU As String
            Get
                Return mName
            End Get
        End Property
        Public ReadOnly Property Count As Short
            Get
                Return CShort(Cells.Count)
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return mName
        End Function
    End Class

    Public Class Row
        Inherits IVRow
    End Class

    Public Class IVSection
        Friend Rows As New List(Of Row)
        Public ReadOnly Property Count As Short
            Get
                Return CShort(Rows.Count)
            End Get
        End Property
        Default Public ReadOnly Property Row(index As Short) As Row
            Get
                Return Rows(index)
            End Get
        End Property
    End Class

    Public Class Section
        Inherits IVSection
    End Class

    Public Class Characters
        Friend mShape As Shape
        Public Property Text As String
            Get
                Return mShape.Text
            End Get
            Set(value As String)
                mShape.Text = value
            End Set
        End Property
        ''' <summary>
        ''' Begin and End are ignored. The value always goes to row 0 of the Character section, so
        ''' it covers the whole text, whereas Visio applies it only to the Begin–End character
        ''' range.
        ''' </summary>
        Public Property CharProps(index As Short) As Short
            Get
                Return CShort(mShape.CellsSRC(VisSectionIndices.visSectionCharacter, 0, index).ResultIU)
            End Get
            Set(value As Short)
                mShape.CellsSRC(VisSectionIndices.visSectionCharacter, 0, index).ResultIU = value
            End Set
        End Property
        Public Property Begin As Integer
        Public Property [End] As Integer
        ''' <summary>The field replaces the text and shows its formula's value (a plain string or number; any other formula shows as written).</summary>
        Public Sub AddCustomField(formula As String, format As Short)
            mShape.Text = New Cell With {.Formula = formula}.ResultStr
        End Sub
    End Class

    ''' <summary>A shape: name, text, cells in sections and rows, and the shapes of its group.</summary>
    Public Class IVShape
        Friend mParent As Object
        Friend mID As Integer
        Friend mName As String
        Friend mMaster As Master
        Friend mType As Short = 3
        Friend Sections As New Dictionary(Of Integer, Section)
        Friend Named As New Dictionary(Of String, Cell)(StringComparer.OrdinalIgnoreCase)
        Friend mShapes As Shapes
        Friend mUniqueID As String
        Private mText As String = String.Empty

        Public Property Text As String
            Get
                Return mText
            End Get
            Set(value As String)
                mText = If(value, String.Empty)
            End Set
        End Property
        Public ReadOnly Property ID As Integer
            Get
                Return mID
            End Get
        End Property
        Public ReadOnly Property NameID As String
            Get
                Return "Sheet." & mID
            End Get
        End Property
        Public Property Name As String
            Get
                Return If(mName, NameID)
            End Get
            Set(value As String)
                mName = value
            End Set
        End Property
        Public Property NameU As String
            Get
                Return Name
            End Get
            Set(value As String)
                Name = value
            End Set
        End Property
        Public ReadOnly Property [Type] As Short
            Get
                Return mType
            End Get
        End Property
        Public ReadOnly Property Master As Master
            Get
                Return mMaster
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return mParent
            End Get
        End Property
        Public ReadOnly Property ContainingShape As Shape
            Get
                Return TryCast(mParent, Shape)
            End Get
        End Property
        Public ReadOnly Property ContainingPage As Page
            Get
                Dim p = mParent
                While TypeOf p Is Shape
                    p = DirectCast(p, Shape).mParent
                End While
                Return TryCast(p, Page)
            End Get
        End Property
        Public ReadOnly Property ContainingMaster As Master
            Get
                Dim p = mParent
                While TypeOf p Is Shape
                    p = DirectCast(p, Shape).mParent
                End While
                Return TryCast(p, Master)
            End Get
        End Property
        Public ReadOnly Property Document As Document
            Get
                Dim p = mParent
                While TypeOf p Is Shape
                    p = DirectCast(p, Shape).mParent
                End While
                If TypeOf p Is Page Then Return DirectCast(p, Page).mDocument
                If TypeOf p Is Master Then Return DirectCast(p, Master).mDocument
                Return TryCast(p, Document)
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Dim d = Document
                Return If(d Is Nothing, Nothing, d.mApplication)
            End Get
        End Property
        Public ReadOnly Property Shapes As Shapes
            Get
                If mShapes Is Nothing Then mShapes = New Shapes(Me)
                Return mShapes
            End Get
        End Property
        Public ReadOnly Property Characters As Characters
            Get
                Return New Characters With {.mShape = DirectCast(Me, Shape)}
            End Get
        End Property
        Public Event ShapeAdded(Shape As IVShape)
        Friend Sub OnShapeAdded(shape As Shape)
            RaiseEvent ShapeAdded(shape)
        End Sub
        Public Property Stat As Short
        Public Property FillStyle As String = "Normal"
        Public Property LineStyle As String = "Normal"
        Public Property TextStyle As String = "Normal"
        Public Property Style As String = "Normal"
        ''' <summary>
        ''' This is always a new empty collection, even after GlueTo, whereas Visio lists the
        ''' shape's connections.
        ''' </summary>
        Public ReadOnly Property Connects As Connects
            Get
                Return New Connects()
            End Get
        End Property

        Public Function UniqueID(flags As Short) As String
            If mUniqueID Is Nothing AndAlso flags = VisUniqueIDArgs.visGetOrMakeGUID Then mUniqueID = "{" & Guid.NewGuid().ToString().ToUpper() & "}"
            If flags = VisUniqueIDArgs.visDeleteGUID Then mUniqueID = Nothing
            Return If(mUniqueID, String.Empty)
        End Function

        ' ---- cells ----
        Private Shared ReadOnly Fixed As String(,) = {
            {"1", "1", "0", "PinX"}, {"1", "1", "1", "PinY"}, {"1", "1", "2", "Width"}, {"1", "1", "3", "Height"},
            {"1", "1", "4", "LocPinX"}, {"1", "1", "5", "LocPinY"}, {"1", "1", "6", "Angle"}, {"1", "1", "7", "FlipX"}, {"1", "1", "8", "FlipY"},
            {"1", "2", "0", "LineWeight"}, {"1", "2", "1", "LineColor"}, {"1", "2", "2", "LinePattern"},
            {"1", "3", "0", "FillForegnd"}, {"1", "3", "1", "FillBkgnd"}, {"1", "3", "2", "FillPattern"},
            {"1", "4", "0", "BeginX"}, {"1", "4", "1", "BeginY"}, {"1", "4", "2", "EndX"}, {"1", "4", "3", "EndY"},
            {"1", "11", "0", "LeftMargin"}, {"1", "11", "1", "RightMargin"}, {"1", "11", "2", "TopMargin"}, {"1", "11", "3", "BottomMargin"}, {"1", "11", "4", "VerticalAlign"},
            {"1", "12", "0", "TxtPinX"}, {"1", "12", "1", "TxtPinY"}, {"1", "12", "2", "TxtWidth"}, {"1", "12", "3", "TxtHeight"}, {"1", "12", "4", "TxtLocPinX"}, {"1", "12", "5", "TxtLocPinY"}, {"1", "12", "6", "TxtAngle"},
            {"3", "0", "0", "Char.Font"}, {"3", "0", "1", "Char.Color"}, {"3", "0", "2", "Char.Style"}, {"3", "0", "7", "Char.Size"},
            {"4", "0", "3", "Para.SpLine"}, {"4", "0", "6", "Para.HorzAlign"}}

        Private Shared Function NamedSection(prefix As String) As Integer
            Select Case prefix.ToLowerInvariant()
                Case "prop" : Return VisSectionIndices.visSectionProp
                Case "user" : Return VisSectionIndices.visSectionUser
                Case "actions" : Return VisSectionIndices.visSectionAction
                Case "connections" : Return VisSectionIndices.visSectionConnectionPts
                Case "controls" : Return VisSectionIndices.visSectionControls
                Case "scratch" : Return VisSectionIndices.visSectionScratch
            End Select
            Return -1
        End Function

        Private Shared Function ColumnNames(section As Integer) As String()
            Select Case section
                Case VisSectionIndices.visSectionProp : Return {"Value", "Prompt", "Label", "Format", "SortKey", "Type", "Invisible", "Verify", "LangID", "Calendar"}
                Case VisSectionIndices.visSectionUser : Return {"Value", "Prompt"}
                Case VisSectionIndices.visSectionAction : Return {"Action", "Menu", "TagName", "Help", "Checked", "Disabled", "ReadOnly", "Invisible", "BeginGroup", "ButtonFace", "SortKey", "FlyoutChild"}
                Case VisSectionIndices.visSectionConnectionPts : Return {"X", "Y", "DirX", "DirY", "Type"}
                Case VisSectionIndices.visSectionControls : Return {"X", "Y", "XDyn", "YDyn", "XCon", "YCon", "CanGlue", "Prompt"}
                Case VisSectionIndices.visSectionScratch : Return {"X", "Y", "A", "B", "C", "D"}
            End Select
            If section >= VisSectionIndices.visSectionFirstComponent AndAlso section <= VisSectionIndices.visSectionLastComponent Then Return {"X", "Y", "A", "B", "C", "D"}
            Return Nothing
        End Function

        Private Function GetSection(section As Integer, create As Boolean) As Section
            Dim sec As Section = Nothing
            If Not Sections.TryGetValue(section, sec) AndAlso create Then
                sec = New Section()
                Sections(section) = sec
            End If
            Return sec
        End Function

        Private Function GetCell(section As Integer, row As Integer, column As Integer, name As String) As Cell
            Dim sec = GetSection(section, True)
            While sec.Rows.Count <= row
                sec.Rows.Add(New Row())
            End While
            Dim r = sec.Rows(row)
            Dim c As Cell = Nothing
            If Not r.Cells.TryGetValue(column, c) Then
                c = New Cell With {.mShape = DirectCast(Me, Shape), .mRow = r}
                r.Cells(column) = c
            End If
            c.mName = If(name, CellName(section, row, column, r))
            Return c
        End Function

        Private Shared Function CellName(section As Integer, row As Integer, column As Integer, r As Row) As String
            For i = 0 To Fixed.GetLength(0) - 1
                If CInt(Fixed(i, 0)) = section AndAlso CInt(Fixed(i, 1)) = row AndAlso CInt(Fixed(i, 2)) = column Then Return Fixed(i, 3)
            Next
            Dim cols = ColumnNames(section)
            Dim col = If(cols IsNot Nothing AndAlso column < cols.Length, cols(column), column.ToString())
            Dim prefix As String = Nothing
            Select Case section
                Case VisSectionIndices.visSectionProp : prefix = "Prop"
                Case VisSectionIndices.visSectionUser : prefix = "User"
                Case VisSectionIndices.visSectionAction : prefix = "Actions"
                Case VisSectionIndices.visSectionConnectionPts : prefix = "Connections"
                Case VisSectionIndices.visSectionControls : prefix = "Controls"
            End Select
            If prefix IsNot Nothing AndAlso r.Name <> String.Empty Then Return prefix & "." & r.Name & "." & col
            If prefix IsNot Nothing Then Return prefix & "." & col & (row + 1)
            If section >= VisSectionIndices.visSectionFirstComponent AndAlso section <= VisSectionIndices.visSectionLastComponent Then
                Return "Geometry" & (section - VisSectionIndices.visSectionFirstComponent + 1) & "." & col & row
            End If
            Return section & "." & row & "." & column
        End Function

        ''' <summary>Finds a cell by name; Nothing when a named row (Prop., User. …) is missing. Other cells are built in: they always exist.</summary>
        Private Function FindCell(name As String, create As Boolean) As Cell
            For i = 0 To Fixed.GetLength(0) - 1
                If String.Equals(Fixed(i, 3), name, StringComparison.OrdinalIgnoreCase) Then Return GetCell(CInt(Fixed(i, 0)), CInt(Fixed(i, 1)), CInt(Fixed(i, 2)), Fixed(i, 3))
            Next
            Dim parts = name.Split("."c)
            If parts.Length >= 2 Then
                Dim section = NamedSection(parts(0))
                If section < 0 AndAlso parts(0).StartsWith("Geometry", StringComparison.OrdinalIgnoreCase) Then
                    Dim n As Integer
                    If Integer.TryParse(parts(0).Substring(8), n) Then section = VisSectionIndices.visSectionFirstComponent + n - 1
                End If
                If section >= 0 Then
                    Dim cols = ColumnNames(section)
                    Dim sec = GetSection(section, False)
                    If sec IsNot Nothing Then
                        For r = 0 To sec.Rows.Count - 1
                            If sec.Rows(r).Name <> String.Empty AndAlso String.Equals(sec.Rows(r).Name, parts(1), StringComparison.OrdinalIgnoreCase) Then
                                Dim colIndex = If(parts.Length > 2, Array.FindIndex(cols, Function(c) String.Equals(c, parts(2), StringComparison.OrdinalIgnoreCase)), 0)
                                If colIndex < 0 Then Exit For
                                Return GetCell(section, r, colIndex, Nothing)
                            End If
                        Next
                    End If
                    Dim m = System.Text.RegularExpressions.Regex.Match(parts(1), "^([A-Za-z]+)(\d+)$")
                    If parts.Length = 2 AndAlso m.Success AndAlso cols IsNot Nothing Then
                        Dim colIndex = Array.FindIndex(cols, Function(c) String.Equals(c, m.Groups(1).Value, StringComparison.OrdinalIgnoreCase))
                        Dim rowIndex = CInt(m.Groups(2).Value) - If(section = VisSectionIndices.visSectionConnectionPts OrElse section = VisSectionIndices.visSectionControls OrElse section = VisSectionIndices.visSectionScratch, 1, 0)
                        If colIndex >= 0 AndAlso (create OrElse (sec IsNot Nothing AndAlso sec.Rows.Count > rowIndex)) Then Return GetCell(section, rowIndex, colIndex, Nothing)
                    End If
                    If section >= VisSectionIndices.visSectionFirstComponent AndAlso parts.Length = 2 Then
                        Dim flags = {"NoFill", "NoLine", "NoShow", "NoSnap"}
                        Dim f = Array.FindIndex(flags, Function(c) String.Equals(c, parts(1), StringComparison.OrdinalIgnoreCase))
                        If f >= 0 Then Return GetCell(section, 0, f, Nothing)
                    End If
                    Return Nothing
                End If
            End If
            ' A name that matches none of the rules above gets a new cell, which is kept from then
            ' on, so a made-up name such as "Foo" is accepted; Visio raises an error for a cell
            ' that does not exist.
            Dim cell As Cell = Nothing
            If Not Named.TryGetValue(name, cell) Then
                cell = New Cell With {.mShape = DirectCast(Me, Shape), .mName = name}
                Named(name) = cell
            End If
            Return cell
        End Function

        Default Public ReadOnly Property Cells(localeSpecificCellName As String) As Cell
            Get
                Dim c = FindCell(localeSpecificCellName, True)
                If c Is Nothing Then Throw New COMException("Unexpected end of file.", &H86DB089E)
                Return c
            End Get
        End Property
        Public ReadOnly Property CellsU(localeIndependentCellName As String) As Cell
            Get
                Return Cells(localeIndependentCellName)
            End Get
        End Property
        Public ReadOnly Property CellsSRC(section As Short, row As Short, column As Short) As Cell
            Get
                Return GetCell(section, row, column, Nothing)
            End Get
        End Property
        ''' <summary>
        ''' fExistsLocally is ignored. FindCell makes a cell for any unrecognized name even when
        ''' create is False, so this returns -1 for a name like "Foo", where Visio returns 0; 0
        ''' comes only from a missing named row (Prop.X with no row X) or a missing numbered row
        ''' such as Geometry1.X1.
        ''' </summary>
        Public ReadOnly Property CellExists(localeSpecificCellName As String, fExistsLocally As Short) As Short
            Get
                Return If(FindCell(localeSpecificCellName, False) IsNot Nothing, CShort(-1), CShort(0))
            End Get
        End Property
        ''' <summary>
        ''' fExistsLocally is ignored and only sections held by this shape count, whereas Visio,
        ''' when the flag is 0, also counts a section inherited from the master.
        ''' </summary>
        Public ReadOnly Property SectionExists(section As Short, fExistsLocally As Short) As Short
            Get
                Return If(Sections.ContainsKey(section), CShort(-1), CShort(0))
            End Get
        End Property
        Public ReadOnly Property RowCount(section As Short) As Short
            Get
                Dim sec = GetSection(section, False)
                Return If(sec Is Nothing, CShort(0), CShort(sec.Rows.Count))
            End Get
        End Property
        Public ReadOnly Property Section(index As Short) As Section
            Get
                Return GetSection(index, True)
            End Get
        End Property
        Public Function AddSection(section As Short) As Short
            If section = VisSectionIndices.visSectionLastComponent Then
                section = VisSectionIndices.visSectionFirstComponent
                While Sections.ContainsKey(section)
                    section += 1S
                End While
            End If
            GetSection(section, True)
            Return section
        End Function
        Public Function AddRow(section As Short, row As Short, rowTag As Short) As Short
            Dim sec = GetSection(section, True)
            If row < 0 OrElse row > sec.Rows.Count Then row = CShort(sec.Rows.Count)
            sec.Rows.Insert(row, New Row With {.Tag = rowTag})
            Return row
        End Function
        Public Function AddRows(section As Short, row As Short, rowTag As Short, rowCount As Short) As Short
            Dim first = AddRow(section, row, rowTag)
            For i = 2 To rowCount
                AddRow(section, CShort(first + i - 1), rowTag)
            Next
            Return first
        End Function
        Public Function AddNamedRow(section As Short, rowName As String, rowTag As Short) As Short
            Dim index = AddRow(section, VisRowIndices.visRowLast, rowTag)
            GetSection(section, False).Rows(index).Name = rowName
            Return index
        End Function
        Public Sub DeleteRow(section As Short, row As Short)
            Dim sec = GetSection(section, False)
            ' A missing section or a row index outside the section is silently ignored here,
            ' whereas Visio raises an error.
            If sec IsNot Nothing AndAlso row >= 0 AndAlso row < sec.Rows.Count Then sec.Rows.RemoveAt(row)
        End Sub

        ' ---- shapes ----
        Public Function Drop(objectToDrop As Object, xPos As Double, yPos As Double) As Shape
            Return Shapes.DropShape(objectToDrop, xPos, yPos)
        End Function
        Public Function DrawRectangle(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Shape
            Return Shapes.DrawShape(x1, y1, x2, y2, False)
        End Function
        Public Function DrawOval(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Shape
            Return Shapes.DrawShape(x1, y1, x2, y2, False)
        End Function
        Public Function DrawLine(xBegin As Double, yBegin As Double, xEnd As Double, yEnd As Double) As Shape
            Return Shapes.DrawShape(xBegin, yBegin, xEnd, yEnd, True)
        End Function
        Public Function Import(fileName As String) As Shape
            Return Shapes.ImportFile(fileName)
        End Function
        ''' <summary>A window on the shape's page (group editing is not shown here).</summary>
        Public Function OpenDrawWindow() As Window
            Dim app = Application
            Dim w As New Window With {.mDocument = Document, .mPage = ContainingPage, .mID = app.Windows.Items.Count + 1}
            app.Windows.Items.Add(w)
            Return w
        End Function
        Public Function Duplicate() As Shape
            Dim owner As Shapes = If(TypeOf mParent Is Shape, DirectCast(mParent, Shape).Shapes, If(TypeOf mParent Is Page, DirectCast(mParent, Page).Shapes, DirectCast(mParent, Master).Shapes))
            Return owner.AddCopy(DirectCast(Me, Shape))
        End Function
        ''' <summary>Puts this shape alone on the stand-in clipboard that Page.Paste reads, then deletes it.</summary>
        Public Sub Cut(Optional flags As Object = Nothing)
            Application.mClipboard.Clear()
            Application.mClipboard.Add(DirectCast(Me, Shape))
            Delete()
        End Sub
        Public Sub Delete()
            Dim owner As Shapes = If(TypeOf mParent Is Shape, DirectCast(mParent, Shape).mShapes, If(TypeOf mParent Is Page, DirectCast(mParent, Page).Shapes, If(TypeOf mParent Is Master, DirectCast(mParent, Master).Shapes, Nothing)))
            If owner IsNot Nothing Then owner.Items.Remove(DirectCast(Me, Shape))
            Stat = VisStatCodes.visStatDeleted
        End Sub
        ''' <summary>Makes this shape a group shape and returns it.</summary>
        Public Function Group() As Shape
            mType = 2
            Return DirectCast(Me, Shape)
        End Function
        Public Sub Ungroup()
            Dim owner As Shapes = If(TypeOf mParent Is Shape, DirectCast(mParent, Shape).Shapes, DirectCast(mParent, Page).Shapes)
            If mShapes IsNot Nothing Then
                For Each s In mShapes.Items
                    s.mParent = owner.mOwner
                    owner.Items.Add(s)
                Next
                mShapes.Items.Clear()
            End If
            Delete()
        End Sub
        Public Sub BringToFront()
            Reorder(True)
        End Sub
        Public Sub SendToBack()
            Reorder(False)
        End Sub
        ''' <summary>
        ''' This does nothing here, whereas Visio moves the shape one step back in the stacking
        ''' order.
        ''' </summary>
        Public Sub SendBackward()
        End Sub
        Private Sub Reorder(front As Boolean)
            Dim owner As Shapes = If(TypeOf mParent Is Shape, DirectCast(mParent, Shape).Shapes, If(TypeOf mParent Is Page, DirectCast(mParent, Page).Shapes, Nothing))
            If owner Is Nothing Then Return
            owner.Items.Remove(DirectCast(Me, Shape))
            If front Then owner.Items.Add(DirectCast(Me, Shape)) Else owner.Items.Insert(0, DirectCast(Me, Shape))
        End Sub
        Public Sub FlipHorizontal()
            Cells("FlipX").Formula = If(Cells("FlipX").ResultIU <> 0, "FALSE", "TRUE")
        End Sub
        Public Sub FlipVertical()
            Cells("FlipY").Formula = If(Cells("FlipY").ResultIU <> 0, "FALSE", "TRUE")
        End Sub
        Public Sub Rotate90()
            Cells("Angle").ResultIU = Cells("Angle").ResultIU + Math.PI / 2
        End Sub
        ''' <summary>Moves a point from this shape's coordinates to another's by the pin offsets only.</summary>
        Public Sub TransformXYTo(otherShape As IVShape, x As Double, y As Double, ByRef xprime As Double, ByRef yprime As Double)
            xprime = x + Cells("PinX").ResultIU - Cells("LocPinX").ResultIU - (otherShape.Cells("PinX").ResultIU - otherShape.Cells("LocPinX").ResultIU)
            yprime = y + Cells("PinY").ResultIU - Cells("LocPinY").ResultIU - (otherShape.Cells("PinY").ResultIU - otherShape.Cells("LocPinY").ResultIU)
        End Sub
        ''' <summary>Neighbours by overlap of the shapes' boxes on the same page.</summary>
        Public Function SpatialNeighbors(relation As Short, tolerance As Double, flags As Short, Optional resultRoot As Object = Nothing) As Selection
            ' relation, flags and resultRoot are ignored. Every other top-level shape on the page
            ' whose box overlaps within tolerance is returned, whatever relation code is asked
            ' for, and shapes inside groups are never checked, unlike Visio, which answers by the
            ' given relation.
            Dim sel As New Selection()
            Dim page = ContainingPage
            If page Is Nothing Then Return sel
            For Each s In page.Shapes.Items
                If s IsNot Me AndAlso Overlaps(s, tolerance) Then sel.Items.Add(s)
            Next
            Return sel
        End Function
        Private Function Overlaps(other As IVShape, tolerance As Double) As Boolean
            Dim ax = Cells("PinX").ResultIU - Cells("LocPinX").ResultIU, ay = Cells("PinY").ResultIU - Cells("LocPinY").ResultIU
            Dim bx = other.Cells("PinX").ResultIU - other.Cells("LocPinX").ResultIU, by = other.Cells("PinY").ResultIU - other.Cells("LocPinY").ResultIU
            Return ax - tolerance <= bx + other.Cells("Width").ResultIU AndAlso bx <= ax + Cells("Width").ResultIU + tolerance AndAlso
                   ay - tolerance <= by + other.Cells("Height").ResultIU AndAlso by <= ay + Cells("Height").ResultIU + tolerance
        End Function

        ' ---- copy and XML ----
        Friend Sub CopyFrom(source As IVShape)
            Text = source.Text
            mType = source.mType
            FillStyle = source.FillStyle : LineStyle = source.LineStyle : TextStyle = source.TextStyle
            For Each kv In source.Sections
                Dim sec = GetSection(kv.Key, True)
                For Each r In kv.Value.Rows
                    Dim nr As New Row With {.Name = r.Name, .Tag = r.Tag}
                    For Each c In r.Cells
                        nr.Cells(c.Key) = New Cell With {.mShape = DirectCast(Me, Shape), .mRow = nr, .mName = c.Value.mName, .Formula = c.Value.Formula}
                    Next
                    sec.Rows.Add(nr)
                Next
            Next
            For Each kv In source.Named
                Named(kv.Key) = New Cell With {.mShape = DirectCast(Me, Shape), .mName = kv.Key, .Formula = kv.Value.Formula}
            Next
            If source.mShapes IsNot Nothing Then
                For Each s In source.mShapes.Items
                    Shapes.AddCopy(s)
                Next
            End If
        End Sub

        Friend Function ToXml() As XElement
            Dim x As New XElement("Shape", New XAttribute("ID", mID), New XAttribute("Type", mType), New XElement("Text", Text))
            If mName IsNot Nothing Then x.Add(New XAttribute("Name", mName))
            If mMaster IsNot Nothing Then x.Add(New XAttribute("Master", mMaster.Name))
            If mUniqueID IsNot Nothing Then x.Add(New XAttribute("UniqueID", mUniqueID))
            For Each kv In Sections
                Dim xs As New XElement("Section", New XAttribute("N", kv.Key))
                For Each r In kv.Value.Rows
                    Dim xr As New XElement("Row", New XAttribute("N", r.Name), New XAttribute("T", r.Tag))
                    For Each c In r.Cells
                        xr.Add(New XElement("Cell", New XAttribute("N", c.Key), New XAttribute("F", c.Value.Formula)))
                    Next
                    xs.Add(xr)
                Next
                x.Add(xs)
            Next
            For Each kv In Named
                x.Add(New XElement("Cell", New XAttribute("N", kv.Key), New XAttribute("F", kv.Value.Formula)))
            Next
            If mShapes IsNot Nothing Then
                For Each s In mShapes.Items
                    x.Add(s.ToXml())
                Next
            End If
            Return x
        End Function

        Friend Sub FromXml(x As XElement, doc As Document)
            mID = CInt(x.@ID)
            mType = CShort(x.@Type)
            mName = x.@Name
            mUniqueID = x.@UniqueID
            Text = x.<Text>.Value
            If x.@Master IsNot Nothing AndAlso doc IsNot Nothing Then mMaster = doc.Masters.Find(x.@Master)
            For Each xs In x.<Section>
                Dim sec = GetSection(CInt(xs.@N), True)
                For Each xr In xs.<Row>
                    Dim r As New Row With {.Name = xr.@N, .Tag = CShort(xr.@T)}
                    For Each xc In xr.<Cell>
                        r.Cells(CInt(xc.@N)) = New Cell With {.mShape = DirectCast(Me, Shape), .mRow = r, .Formula = xc.@F}
                    Next
                    sec.Rows.Add(r)
                Next
            Next
            For Each xc In x.<Cell>
                Named(xc.@N) = New Cell With {.mShape = DirectCast(Me, Shape), .mName = xc.@N, .Formula = xc.@F}
            Next
            For Each xc In x.<Shape>
                Dim s As New Shape With {.mParent = Me}
                s.FromXml(xc, doc)
                Shapes.Items.Add(s)
            Next
        End Sub
    End Class

    Public Class Shape
        Inherits IVShape
    End Class

    Public Class IVShapes
        Implements IEnumerable
        Friend mOwner As Object
        Friend Items As New List(Of Shape)

        Friend Sub New(owner As Object)
            mOwner = owner
        End Sub
        Public ReadOnly Property Count As Short
            Get
                Return CShort(Items.Count)
            End Get
        End Property
        Default Public ReadOnly Property Item(nameOrIndex As Object) As Shape
            Get
                If TypeOf nameOrIndex Is String Then
                    Dim s = Items.Find(Function(x) String.Equals(x.Name, CStr(nameOrIndex), StringComparison.OrdinalIgnoreCase) OrElse x.NameID = CStr(nameOrIndex))
                    If s Is Nothing Then Throw New COMException("Object name not found.", &H86DB0BB8)
                    Return s
                End If
                Return Items(CInt(nameOrIndex) - 1)
            End Get
        End Property
        Public ReadOnly Property ItemFromID(id As Integer) As Shape
            Get
                For Each s In Items
                    If s.ID = id Then Return s
                    If s.mShapes IsNot Nothing Then
                        Try
                            Return s.mShapes.ItemFromID(id)
                        Catch ex As COMException
                        End Try
                    End If
                Next
                Throw New COMException("Invalid sheet identifier.", &H86DB0BB9)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function

        Private Function NextID() As Integer
            Dim o = mOwner
            While TypeOf o Is Shape
                o = DirectCast(o, Shape).mParent
            End While
            If TypeOf o Is Page Then
                DirectCast(o, Page).mLastID += 1
                Return DirectCast(o, Page).mLastID
            End If
            If TypeOf o Is Master Then
                DirectCast(o, Master).mLastID += 1
                Return DirectCast(o, Master).mLastID
            End If
            Return Items.Count + 1
        End Function
        Friend Function NewShape() As Shape
            Dim s As New Shape With {.mParent = mOwner, .mID = NextID()}
            Items.Add(s)
            If TypeOf mOwner Is Shape Then DirectCast(mOwner, Shape).OnShapeAdded(s)
            Return s
        End Function
        ''' <summary>A foreign (imported or embedded) shape that records the file it came from.</summary>
        Friend Function ImportFile(fileName As String) As Shape
            Dim s = NewShape()
            s.mType = 4
            s.Named("ImportFile") = New Cell With {.mShape = s, .mName = "ImportFile", .Formula = """" & fileName & """"}
            Return s
        End Function
        Friend Function AddCopy(source As IVShape) As Shape
            Dim s = NewShape()
            s.CopyFrom(source)
            s.mMaster = source.mMaster
            If source.mName IsNot Nothing Then s.mName = UniqueName(source.mName)
            Return s
        End Function
        Private Function UniqueName(baseName As String) As String
            Dim root = System.Text.RegularExpressions.Regex.Replace(baseName, "\.\d+$", "")
            If Not Items.Exists(Function(x) x.mName IsNot Nothing AndAlso String.Equals(x.mName, root, StringComparison.OrdinalIgnoreCase)) Then Return root
            Return root & "." & Items(Items.Count - 1).ID
        End Function
        Friend Function DropShape(objectToDrop As Object, x As Double, y As Double) As Shape
            Dim s As Shape
            If TypeOf objectToDrop Is Master Then
                Dim m = DirectCast(objectToDrop, Master)
                Dim doc = If(TypeOf mOwner Is Page, DirectCast(mOwner, Page).mDocument, Nothing)
                If doc Is Nothing AndAlso TypeOf mOwner Is Shape Then doc = DirectCast(mOwner, Shape).Document
                If doc IsNot Nothing AndAlso m.mDocument IsNot doc Then m = doc.Masters.AddCopy(m)
                s = NewShape()
                If m.Shapes.Count = 1 Then
                    s.CopyFrom(m.Shapes.Items(0))
                Else
                    For Each mshp In m.Shapes.Items
                        s.Shapes.AddCopy(mshp)
                    Next
                    If m.Shapes.Count > 1 Then s.mType = 2
                End If
                s.mMaster = m
                s.mName = UniqueName(m.Name)
            Else
                s = AddCopy(DirectCast(objectToDrop, IVShape))
            End If
            s.Cells("PinX").ResultIU = x
            s.Cells("PinY").ResultIU = y
            Return s
        End Function
        ''' <summary>
        ''' Unlike Visio, no Geometry section or Angle is written, so a rectangle and an oval from
        ''' the same corners come out identical. For example, a line from (0,0) to (3,4) gets PinX
        ''' 1.5, PinY 2, Width 5, Height 0, LocPinX 2.5, and its Begin and End cells set, but Angle
        ''' stays 0 where Visio would give about 0.93 radians.
        ''' </summary>
        Friend Function DrawShape(x1 As Double, y1 As Double, x2 As Double, y2 As Double, line As Boolean) As Shape
            Dim s = NewShape()
            s.Cells("PinX").ResultIU = (x1 + x2) / 2
            s.Cells("PinY").ResultIU = (y1 + y2) / 2
            s.Cells("Width").ResultIU = If(line, Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2), Math.Abs(x2 - x1))
            s.Cells("Height").ResultIU = If(line, 0, Math.Abs(y2 - y1))
            s.Cells("LocPinX").ResultIU = s.Cells("Width").ResultIU / 2
            s.Cells("LocPinY").ResultIU = s.Cells("Height").ResultIU / 2
            If line Then
                s.Cells("BeginX").ResultIU = x1 : s.Cells("BeginY").ResultIU = y1
                s.Cells("EndX").ResultIU = x2 : s.Cells("EndY").ResultIU = y2
            End If
            Return s
        End Function
    End Class

    Public Class Shapes
        Inherits IVShapes
        Friend Sub New(owner As Object)
            MyBase.New(owner)
        End Sub
    End Class

    Public Class IVMaster
        Friend mDocument As Document
        Friend mLastID As Integer
        Friend mShapes As Shapes
        Friend mID As Integer
        Public Property Name As String = String.Empty
        Public Property NameU As String
            Get
                Return Name
            End Get
            Set(value As String)
                Name = value
            End Set
        End Property
        Public Property Prompt As String = String.Empty
        Public ReadOnly Property ID As Integer
            Get
                Return mID
            End Get
        End Property
        Public ReadOnly Property Shapes As Shapes
            Get
                If mShapes Is Nothing Then mShapes = New Shapes(Me)
                Return mShapes
            End Get
        End Property
        Public ReadOnly Property Document As Document
            Get
                Return mDocument
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return If(mDocument Is Nothing, Nothing, mDocument.mApplication)
            End Get
        End Property
        Public Sub Delete()
            If mDocument IsNot Nothing Then mDocument.Masters.Items.Remove(DirectCast(Me, Master))
        End Sub
    End Class

    Public Class Master
        Inherits IVMaster
    End Class

    Public Class IVMasters
        Implements IEnumerable
        Friend mDocument As Document
        Friend Items As New List(Of Master)
        Public ReadOnly Property Count As Short
            Get
                Return CShort(Items.Count)
            End Get
        End Property
        Friend Function Find(name As String) As Master
            Return Items.Find(Function(m) String.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
        Default Public ReadOnly Property Item(nameOrIndex As Object) As Master
            Get
                If TypeOf nameOrIndex Is String Then
                    Dim m = Find(CStr(nameOrIndex))
                    If m Is Nothing Then Throw New COMException("Object name not found.", &H86DB0BB8)
                    Return m
                End If
                Return Items(CInt(nameOrIndex) - 1)
            End Get
        End Property
        Public ReadOnly Property ItemU(nameOrIndex As Object) As Master
            Get
                Return Item(nameOrIndex)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
        Friend Function AddCopy(source As IVMaster) As Master
            Dim m = Find(source.Name)
            If m IsNot Nothing Then Return m
            m = New Master With {.mDocument = mDocument, .Name = source.Name, .Prompt = source.Prompt, .mID = Items.Count + 1}
            Items.Add(m)
            If source.mShapes IsNot Nothing Then
                For Each s In source.mShapes.Items
                    m.Shapes.AddCopy(s)
                Next
            End If
            Return m
        End Function
    End Class

    Public Class Masters
        Inherits IVMasters
    End Class

    Public Class IVPage
        Friend mDocument As Document
        Friend mLastID As Integer
        Friend mShapes As Shapes
        Friend mPageSheet As Shape
        Friend mID As Integer
        Public Property Name As String = String.Empty
        Public Property NameU As String
            Get
                Return Name
            End Get
            Set(value As String)
                Name = value
            End Set
        End Property
        Public Property Background As Short
        Public Property Stat As Short
        Public ReadOnly Property ID As Integer
            Get
                Return mID
            End Get
        End Property
        Public ReadOnly Property Index As Short
            Get
                Return CShort(mDocument.Pages.Items.IndexOf(DirectCast(Me, Page)) + 1)
            End Get
        End Property
        Public ReadOnly Property Shapes As Shapes
            Get
                If mShapes Is Nothing Then mShapes = New Shapes(Me)
                Return mShapes
            End Get
        End Property
        Public ReadOnly Property PageSheet As Shape
            Get
                If mPageSheet Is Nothing Then mPageSheet = New Shape With {.mParent = Me, .mType = 1}
                Return mPageSheet
            End Get
        End Property
        Public ReadOnly Property Document As Document
            Get
                Return mDocument
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return mDocument.mApplication
            End Get
        End Property
        Public Function Drop(objectToDrop As Object, xPos As Double, yPos As Double) As Shape
            Return Shapes.DropShape(objectToDrop, xPos, yPos)
        End Function
        Public Function DrawRectangle(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Shape
            Return Shapes.DrawShape(x1, y1, x2, y2, False)
        End Function
        Public Function DrawOval(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Shape
            Return Shapes.DrawShape(x1, y1, x2, y2, False)
        End Function
        Public Function DrawLine(xBegin As Double, yBegin As Double, xEnd As Double, yEnd As Double) As Shape
            Return Shapes.DrawShape(xBegin, yBegin, xEnd, yEnd, True)
        End Function
        Public Function Import(fileName As String) As Shape
            Return Shapes.ImportFile(fileName)
        End Function
        ''' <summary>Embeds the file as an icon shape that records the file name.</summary>
        Public Function InsertFromFile(fileName As String, flags As Short) As Shape
            Return Shapes.ImportFile(fileName)
        End Function
        ''' <summary>Pastes what Copy/Cut left on the stand-in clipboard (the shapes of the last Copy).</summary>
        Public Sub Paste(Optional flags As Object = Nothing)
            For Each s In Application.mClipboard
                Shapes.AddCopy(s)
            Next
        End Sub
        Public Sub PasteSpecial(format As Integer, Optional link As Object = Nothing, Optional displayAsIcon As Object = Nothing)
            Paste()
        End Sub
        Public Sub Delete(renumberPages As Short)
            mDocument.Pages.Items.Remove(DirectCast(Me, Page))
        End Sub
        ''' <summary>
        ''' Writes nothing, whereas Visio exports the page to an image file of the type that the
        ''' extension names.
        ''' </summary>
        Public Sub Export(fileName As String)
        End Sub
    End Class

    Public Class Page
        Inherits IVPage
    End Class

    Public Class IVPages
        Implements IEnumerable
        Friend mDocument As Document
        Friend Items As New List(Of Page)
        Public ReadOnly Property Count As Short
            Get
                Return CShort(Items.Count)
            End Get
        End Property
        Default Public ReadOnly Property Item(nameOrIndex As Object) As Page
            Get
                If TypeOf nameOrIndex Is String Then
                    Dim p = Items.Find(Function(x) String.Equals(x.Name, CStr(nameOrIndex), StringComparison.OrdinalIgnoreCase))
                    If p Is Nothing Then Throw New COMException("Object name not found.", &H86DB0BB8)
                    Return p
                End If
                Return Items(CInt(nameOrIndex) - 1)
            End Get
        End Property
        Public ReadOnly Property ItemFromID(id As Integer) As Page
            Get
                Return Items.Find(Function(x) x.ID = id)
            End Get
        End Property
        Public Function Add() As Page
            Dim id = If(Items.Count = 0, 0, Items.Max(Function(x) x.ID) + 1)
            Dim p As New Page With {.mDocument = mDocument, .mID = id, .Name = "Page-" & (Items.Count + 1)}
            Items.Add(p)
            Return p
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Pages
        Inherits IVPages
    End Class

    ''' <summary>A drawing, stencil or template; saved as XML, opened from that XML (another file opens empty).</summary>
    Public Class IVDocument
        Friend mApplication As Application
        Friend mPages As New Pages
        Friend mMasters As New Masters
        Friend mDocumentSheet As Shape
        Friend mFullName As String = String.Empty
        Friend mVBProject As Microsoft.Vbe.Interop.VBProject

        Friend Sub New()
            mPages.mDocument = DirectCast(Me, Document)
            mMasters.mDocument = DirectCast(Me, Document)
        End Sub
        Public Property Saved As Boolean = True
        Public Property Stat As Short
        Public Property PrintFitOnPages As Boolean
        Public Property PrintPagesAcross As Integer
        Public Property PrintPagesDown As Integer
        Public Property PaperSize As Short = VisPaperSizes.visPaperSizeLetter
        Public Property Title As String = String.Empty
        Public Property Subject As String = String.Empty
        Public Property Creator As String = String.Empty
        Public Property Keywords As String = String.Empty
        Public Property Description As String = String.Empty
        Public Property Version As Integer = VisDocVersions.visVersion110
        Public ReadOnly Property Fonts As New Fonts
        ''' <summary>When the document was last saved (its file's time), or when it was made.</summary>
        Public ReadOnly Property TimeSaved As Date
            Get
                Return If(IO.File.Exists(mFullName), IO.File.GetLastWriteTime(mFullName), mCreated)
            End Get
        End Property
        Private ReadOnly mCreated As Date = Date.Now
        Public ReadOnly Property Pages As Pages
            Get
                Return mPages
            End Get
        End Property
        Public ReadOnly Property Masters As Masters
            Get
                Return mMasters
            End Get
        End Property
        Public ReadOnly Property DocumentSheet As Shape
            Get
                If mDocumentSheet Is Nothing Then mDocumentSheet = New Shape With {.mParent = Me, .mType = 1}
                Return mDocumentSheet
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
                Return If(i < 0, String.Empty, mFullName.Substring(0, i + 1))
            End Get
        End Property
        Public ReadOnly Property VBProject As Microsoft.Vbe.Interop.VBProject
            Get
                If mVBProject Is Nothing Then mVBProject = New Microsoft.Vbe.Interop.VBProject("ThisDocument")
                Return mVBProject
            End Get
        End Property
        ''' <summary>Adds a copy of a master (or of a shape, as a new master) to this document's masters.</summary>
        Public Function Drop(objectToDrop As Object, xPos As Double, yPos As Double) As Master
            If TypeOf objectToDrop Is Master Then Return mMasters.AddCopy(DirectCast(objectToDrop, Master))
            Dim shp = DirectCast(objectToDrop, IVShape)
            Dim m As New Master With {.mDocument = DirectCast(Me, Document), .Name = shp.Name, .mID = mMasters.Items.Count + 1}
            m.Shapes.AddCopy(shp)
            mMasters.Items.Add(m)
            Return m
        End Function
        ''' <summary>
        ''' Does nothing here, whereas Visio runs the line as a VBA statement in the document's
        ''' project.
        ''' </summary>
        Public Sub ExecuteLine(line As String)
        End Sub
        Public Sub Save()
            SaveAs(mFullName)
        End Sub
        Public Function SaveAs(fileName As String) As Short
            SaveAsEx(fileName, 0)
            Return 0
        End Function
        Public Sub SaveAsEx(fileName As String, saveFlags As Short)
            Dim x As New XElement("VisioDocument", New XAttribute("Title", Title), New XAttribute("Subject", Subject), New XAttribute("Creator", Creator), New XAttribute("Keywords", Keywords))
            Dim xm As New XElement("Masters")
            For Each m In mMasters.Items
                Dim e As New XElement("Master", New XAttribute("Name", m.Name), New XAttribute("Prompt", m.Prompt))
                For Each s In m.Shapes.Items
                    e.Add(s.ToXml())
                Next
                xm.Add(e)
            Next
            x.Add(xm)
            For Each p In mPages.Items
                Dim e As New XElement("Page", New XAttribute("ID", p.ID), New XAttribute("Name", p.Name), New XAttribute("Background", p.Background), New XElement("PageSheet", p.PageSheet.ToXml()))
                For Each s In p.Shapes.Items
                    e.Add(s.ToXml())
                Next
                x.Add(e)
            Next
            x.Add(New XElement("DocumentSheet", DocumentSheet.ToXml()))
            x.Save(fileName)
            mFullName = fileName
            Saved = True
        End Sub
        Friend Sub Load(fileName As String)
            mFullName = fileName
            Dim x As XElement
            Try
                x = XElement.Load(fileName)
            Catch ex As Exception
                Return
            End Try
            If x.Name.LocalName <> "VisioDocument" Then Return
            Title = x.@Title : Subject = x.@Subject : Creator = x.@Creator : Keywords = x.@Keywords
            For Each e In x.<Masters>.<Master>
                Dim m As New Master With {.mDocument = DirectCast(Me, Document), .Name = e.@Name, .Prompt = e.@Prompt, .mID = mMasters.Items.Count + 1}
                For Each xs In e.<Shape>
                    Dim s As New Shape With {.mParent = m}
                    s.FromXml(xs, Nothing)
                    m.Shapes.Items.Add(s)
                    m.mLastID = Math.Max(m.mLastID, MaxID(s))
                Next
                mMasters.Items.Add(m)
            Next
            For Each e In x.<Page>
                Dim p As New Page With {.mDocument = DirectCast(Me, Document), .mID = CInt(e.@ID), .Name = e.@Name, .Background = CShort(e.@Background)}
                p.PageSheet.FromXml(e.<PageSheet>.<Shape>.First(), DirectCast(Me, Document))
                For Each xs In e.<Shape>
                    Dim s As New Shape With {.mParent = p}
                    s.FromXml(xs, DirectCast(Me, Document))
                    p.Shapes.Items.Add(s)
                    p.mLastID = Math.Max(p.mLastID, MaxID(s))
                Next
                mPages.Items.Add(p)
            Next
            For Each e In x.<DocumentSheet>.<Shape>
                DocumentSheet.FromXml(e, DirectCast(Me, Document))
            Next
        End Sub
        Private Shared Function MaxID(s As Shape) As Integer
            Dim id = s.ID
            If s.mShapes IsNot Nothing Then
                For Each c In s.mShapes.Items
                    id = Math.Max(id, MaxID(c))
                Next
            End If
            Return id
        End Function
        Public Sub Close()
            If mApplication IsNot Nothing Then
                mApplication.Documents.Items.Remove(DirectCast(Me, Document))
                mApplication.Windows.Items.RemoveAll(Function(w) w.mDocument Is Me)
            End If
        End Sub
        Public Sub PrintOut(Optional printRange As Object = Nothing, Optional fromPage As Object = Nothing, Optional toPage As Object = Nothing, Optional scaleCurrentViewToPaper As Object = Nothing, Optional printerName As Object = Nothing, Optional printToFile As Object = Nothing, Optional outputFileName As Object = Nothing, Optional copies As Object = Nothing, Optional collate As Object = Nothing, Optional colorAsBlack As Object = Nothing)
        End Sub
        Public Sub RemoveHiddenInformation(flags As Integer)
        End Sub
        ''' <summary>
        ''' Writes no file, whereas Visio writes the document as PDF or XPS to outputFileName.
        ''' </summary>
        Public Sub ExportAsFixedFormat(fixedFormat As Object, outputFileName As String, intent As Object, printRange As Object, Optional fromPage As Object = Nothing, Optional toPage As Object = Nothing, Optional colorAsBlack As Object = Nothing, Optional includeBackground As Object = Nothing, Optional includeDocumentProperties As Object = Nothing, Optional includeStructureTags As Object = Nothing, Optional useISO19005_1 As Object = Nothing, Optional fixedFormatExtClass As Object = Nothing)
        End Sub
    End Class

    Public Class Document
        Inherits IVDocument
    End Class

    Public Class IVDocuments
        Implements IEnumerable
        Friend mApplication As Application
        Friend Items As New List(Of Document)
        Public ReadOnly Property Count As Short
            Get
                Return CShort(Items.Count)
            End Get
        End Property
        Default Public ReadOnly Property Item(nameOrIndex As Object) As Document
            Get
                If TypeOf nameOrIndex Is String Then
                    Dim d = Items.Find(Function(x) String.Equals(x.Name, CStr(nameOrIndex), StringComparison.OrdinalIgnoreCase) OrElse String.Equals(x.FullName, CStr(nameOrIndex), StringComparison.OrdinalIgnoreCase))
                    If d Is Nothing Then Throw New COMException("Object name not found.", &H86DB0BB8)
                    Return d
                End If
                Return Items(CInt(nameOrIndex) - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
        Private Function NewDocument(fileName As String) As Document
            Dim d As New Document With {.mApplication = mApplication}
            If fileName <> String.Empty AndAlso IO.File.Exists(fileName) Then d.Load(fileName)
            Items.Add(d)
            If Not fileName.EndsWith(".vss", StringComparison.OrdinalIgnoreCase) AndAlso Not fileName.EndsWith(".vssx", StringComparison.OrdinalIgnoreCase) Then
                If d.Pages.Count = 0 Then d.Pages.Add()
                mApplication.Windows.Items.Add(New Window With {.mDocument = d, .mPage = d.Pages.Items(0), .mID = mApplication.Windows.Items.Count + 1})
            End If
            Return d
        End Function
        ''' <summary>A new document from a template: its masters and pages, but no file name.</summary>
        Public Function Add(fileName As String) As Document
            Dim d = NewDocument(If(fileName, String.Empty))
            d.mFullName = "Drawing" & Items.Count
            Return d
        End Function
        Public Function Open(fileName As String) As Document
            If Not IO.File.Exists(fileName) Then Throw New COMException("File not found.", &H86DB03F0)
            Return NewDocument(fileName)
        End Function
        Public Function OpenEx(fileName As String, flags As Short) As Document
            Return Open(fileName)
        End Function
    End Class

    Public Class Documents
        Inherits IVDocuments
    End Class

    Public Class IVWindow
        Public Event BeforeWindowClosed(Window As Window)
        Public Event WindowCloseCanceled(Window As Window)
        Friend mDocument As Document
        Friend mPage As Page
        Friend mID As Integer
        Friend mSelection As New Selection With {.mWindow = DirectCast(Me, Window)}
        Public Property Caption As String = String.Empty
        Public Property WindowState As Integer = VisWindowStates.visWSMaximized
        Public Property Zoom As Double = 1
        Public ReadOnly Property ID As Integer
            Get
                Return mID
            End Get
        End Property
        Public ReadOnly Property [Type] As Short
            Get
                Return VisWinTypes.visDrawing
            End Get
        End Property
        Public ReadOnly Property Document As Document
            Get
                Return mDocument
            End Get
        End Property
        Public Property Page As Object
            Get
                Return mPage
            End Get
            Set(value As Object)
                If TypeOf value Is String Then mPage = mDocument.Pages.Item(value) Else mPage = DirectCast(value, Page)
            End Set
        End Property
        Public ReadOnly Property Selection As Selection
            Get
                Return mSelection
            End Get
        End Property
        Public Sub [Select](sheetObject As Object, selectAction As Short)
            Dim s = DirectCast(sheetObject, Shape)
            If selectAction = VisSelectArgs.visDeselect Then
                mSelection.Items.Remove(s)
            ElseIf Not mSelection.Items.Contains(s) Then
                mSelection.Items.Add(s)
            End If
            SelectionChanged()
        End Sub
        Public Sub SelectAll()
            mSelection.Items.Clear()
            If mPage IsNot Nothing Then mSelection.Items.AddRange(mPage.Shapes.Items)
            SelectionChanged()
        End Sub
        Public Sub DeselectAll()
            mSelection.Items.Clear()
            SelectionChanged()
        End Sub
        Public Sub Paste(Optional flags As Object = Nothing)
            If mPage IsNot Nothing Then mPage.Paste(flags)
        End Sub
        Private Sub SelectionChanged()
            If mDocument IsNot Nothing AndAlso mDocument.mApplication IsNot Nothing Then mDocument.mApplication.OnSelectionChanged(DirectCast(Me, Window))
        End Sub
        Public Sub Activate()
            If mDocument IsNot Nothing AndAlso mDocument.mApplication IsNot Nothing Then mDocument.mApplication.OnWindowActivated(DirectCast(Me, Window))
        End Sub
        Public Sub Close()
            RaiseEvent BeforeWindowClosed(DirectCast(Me, Window))
            If mDocument IsNot Nothing AndAlso mDocument.mApplication IsNot Nothing Then mDocument.mApplication.Windows.Items.Remove(DirectCast(Me, Window))
        End Sub
    End Class

    Public Class Window
        Inherits IVWindow
    End Class

    Public Class IVWindows
        Implements IEnumerable
        Friend Items As New List(Of Window)
        Public ReadOnly Property Count As Short
            Get
                Return CShort(Items.Count)
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Short) As Window
            Get
                Return Items(index - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class Windows
        Inherits IVWindows
    End Class

    Public Class IVSelection
        Implements IEnumerable
        Friend Items As New List(Of Shape)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Shape
            Get
                Return Items(index - 1)
            End Get
        End Property
        Friend mWindow As Window
        Public ReadOnly Property Application As Application
            Get
                If Items.Count > 0 Then Return Items(0).Application
                Return If(mWindow Is Nothing OrElse mWindow.mDocument Is Nothing, Nothing, mWindow.mDocument.mApplication)
            End Get
        End Property
        Public Sub GetIDs(ByRef shapeIDs As Integer())
            shapeIDs = Items.Select(Function(s) s.ID).ToArray()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
        ''' <summary>Puts the selected shapes into a new group shape on their page.</summary>
        Public Function Group() As Shape
            If Items.Count = 0 Then Return Nothing
            Dim owner = If(TypeOf Items(0).mParent Is Shape, DirectCast(Items(0).mParent, Shape).Shapes, DirectCast(Items(0).mParent, Page).Shapes)
            ' The new group gets no pin, width or height of its own, and its members keep their
            ' cells unchanged. Visio instead sizes the group to the members' bounding box and
            ' re-expresses their positions in the group's coordinates.
            Dim g = owner.NewShape()
            g.mType = 2
            For Each s In Items
                owner.Items.Remove(s)
                s.mParent = g
                g.Shapes.Items.Add(s)
            Next
            Items.Clear()
            Items.Add(g)
            Return g
        End Function
        Public Sub Delete()
            For Each s In Items.ToArray()
                s.Delete()
            Next
            Items.Clear()
        End Sub
        Public Sub DeselectAll()
            If mWindow IsNot Nothing Then mWindow.DeselectAll() Else Items.Clear()
        End Sub
        ''' <summary>Copies the selected shapes to the stand-in clipboard that Page.Paste reads.</summary>
        Public Sub Copy(Optional flags As Object = Nothing)
            Dim app = Application
            If app Is Nothing Then Return
            app.mClipboard.Clear()
            app.mClipboard.AddRange(Items)
        End Sub
    End Class

    Public Class Selection
        Inherits IVSelection
    End Class

    Public Class IVStyle
        Friend mDocument As Document
        Public Property Name As String = String.Empty
        Public Property Stat As Short
        Public ReadOnly Property Document As Document
            Get
                Return mDocument
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return If(mDocument Is Nothing, Nothing, mDocument.mApplication)
            End Get
        End Property
    End Class

    Public Class Style
        Inherits IVStyle
    End Class

    Public Class IVConnect
        Public Property FromSheet As Shape
        Public Property ToSheet As Shape
    End Class

    Public Class Connect
        Inherits IVConnect
    End Class

    Public Class IVConnects
        Implements IEnumerable
        Friend Items As New List(Of Connect)
        Public ReadOnly Property Count As Short
            Get
                Return CShort(Items.Count)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class Connects
        Inherits IVConnects
    End Class

    Public Class Font
        Public Property ID As Integer
        Public Property Name As String = String.Empty
    End Class

    ''' <summary>The font table: ID 0 is the default font; other IDs are named by number.</summary>
    Public Class Fonts
        Private ReadOnly Items As New Dictionary(Of Integer, Font)
        Public ReadOnly Property ItemFromID(id As Integer) As Font
            Get
                If Not Items.ContainsKey(id) Then Items(id) = New Font With {.ID = id, .Name = If(id = 0, "Arial", "Font" & id)}
                Return Items(id)
            End Get
        End Property
    End Class

    Public Class Addons
        ''' <summary>
        ''' Registers nothing, whereas Visio adds the file to its add-on list.
        ''' </summary>
        Public Sub Add(fileName As String)
        End Sub
    End Class

    Public Class IVApplication
        Public Event WindowActivated(Window As Window)
        Public Event SelectionChanged(Window As Window)
        Friend Sub OnWindowActivated(w As Window)
            mActiveWindow = w
            RaiseEvent WindowActivated(w)
        End Sub
        Friend Sub OnSelectionChanged(w As Window)
            RaiseEvent SelectionChanged(w)
        End Sub
        Friend mDocuments As New Documents
        Friend mWindows As New Windows
        Friend mActiveWindow As Window
        Friend mClipboard As New List(Of Shape)

        Friend Sub New()
            mDocuments.mApplication = DirectCast(Me, Application)
        End Sub
        Public Property Visible As Boolean = True
        Public Property ScreenUpdating As Short = -1
        Public Property AlertResponse As Short
        Public Property EventsEnabled As Short = -1
        Public Property Stat As Short
        Public Property ShowChanges As Boolean = True
        Public Property StencilPaths As String = String.Empty
        Public Property TemplatePaths As String = String.Empty
        Public Property DeferRecalc As Short
        Public ReadOnly Property Version As String
            Get
                ' This is fixed here, whereas Visio reports the version that is actually running.
                Return "12.0"
            End Get
        End Property
        ''' <summary>
        ''' VBAEnabled is fixed at True and WindowHandle32 at 0 here, whereas Visio reports its real
        ''' VBA state and main window handle.
        ''' </summary>
        Public ReadOnly Property VBAEnabled As Boolean
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property WindowHandle32 As Integer
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property Addons As New Addons
        Public ReadOnly Property Documents As Documents
            Get
                Return mDocuments
            End Get
        End Property
        Public ReadOnly Property Windows As Windows
            Get
                Return mWindows
            End Get
        End Property
        Public ReadOnly Property ActiveWindow As Window
            Get
                If mActiveWindow IsNot Nothing AndAlso mWindows.Items.Contains(mActiveWindow) Then Return mActiveWindow
                Return If(mWindows.Items.Count = 0, Nothing, mWindows.Items(mWindows.Items.Count - 1))
            End Get
        End Property
        Public ReadOnly Property ActiveDocument As Document
            Get
                Dim w = ActiveWindow
                If w IsNot Nothing Then Return w.mDocument
                Return If(mDocuments.Items.Count = 0, Nothing, mDocuments.Items(mDocuments.Items.Count - 1))
            End Get
        End Property
        Public ReadOnly Property ActivePage As Page
            Get
                Dim w = ActiveWindow
                Return If(w Is Nothing, Nothing, w.mPage)
            End Get
        End Property
        ''' <summary>No undo history is kept.</summary>
        Public Sub Undo()
        End Sub
        Public Function OnComponentEnterState(uStateID As Integer, bEnter As Boolean) As Boolean
            Return True
        End Function
        ''' <summary>
        ''' Only empties the document and window lists: no document gets a Close call and no event
        ''' is raised, whereas Visio closes its instance.
        ''' </summary>
        Public Sub Quit()
            mDocuments.Items.Clear()
            mWindows.Items.Clear()
        End Sub
    End Class

    <ProgId("Visio.Application"), Guid("00021A20-0000-0000-C000-000000000046")>
    Public Class Application
        Inherits IVApplication
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    <ProgId("Visio.InvisibleApp")>
    Public Class InvisibleApp
        Inherits Application
        Public Sub New()
            Visible = False
        End Sub
    End Class
End Namespace
