' Draws a grid of text cells into a Visio shape, described by one Data string read from XML. The
' string holds rows such as "{10,bold}A;B;C": a font size and optional bold or italic words in
' braces, followed by the row's cells separated by semicolons. DrawOnShape fills the box X1..X2 by
' Y1..Y2, giving every row an equal share of the height and each row's cells an equal share of the
' width, so rows may have different cell counts. The first row is drawn at the top edge Y2, and
' each later row sits below the one before it.
Imports Aldenor.Xml
Imports Aldenor.Types
Imports Aldenor.Office

Public Class DecorationInfoTable
    Inherits Decoration

#Region " Fields "

    Private mvarX1 As Double
    Private mvarY1 As Double
    Private mvarX2 As Double
    Private mvarY2 As Double
    ''' <summary>
    ''' This field has no initial value, so LoadFromXml must run before DrawOnShape splits it.
    ''' </summary>
    Private mvarData As String

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' The corner properties change the fields that DrawOnShape reads, and a later LoadFromXml call
    ''' overwrites them.
    ''' </summary>
    Public Property X1() As Double
        Get
            Return mvarX1
        End Get
        Set(ByVal Value As Double)
            mvarX1 = Value
        End Set
    End Property

    Public Property Y1() As Double
        Get
            Return mvarY1
        End Get
        Set(ByVal Value As Double)
            mvarY1 = Value
        End Set
    End Property

    Public Property X2() As Double
        Get
            Return mvarX2
        End Get
        Set(ByVal Value As Double)
            mvarX2 = Value
        End Set
    End Property

    Public Property Y2() As Double
        Get
            Return mvarY2
        End Get
        Set(ByVal Value As Double)
            mvarY2 = Value
        End Set
    End Property

#End Region

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        mvarX1 = SwXml.GetAttributeDouble(xmlDecoration, "X1", 0)
        mvarY1 = SwXml.GetAttributeDouble(xmlDecoration, "Y1", 0)
        mvarX2 = SwXml.GetAttributeDouble(xmlDecoration, "X2", 0)
        mvarY2 = SwXml.GetAttributeDouble(xmlDecoration, "Y2", 0)
        mvarData = SwXml.GetAttributeString(xmlDecoration, "Data", "")
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal CTLR As DsUcController)
        Dim s As String
        Dim v() As String
        Dim v1() As String
        Dim v2() As String
        Dim v3() As String
        Dim cellWidth As Double
        Dim tableWidth As Double
        Dim dblCellHeight As Double
        Dim tableHeight As Double
        Dim lngCols As Integer
        Dim lngRows As Integer
        Dim LbX1 As Double
        Dim LbY1 As Double
        Dim LbX2 As Double
        Dim LbY2 As Double
        Dim cellText As String
        Dim sFont As Integer
        Dim sAttributes As Integer
        Dim shpRectangle As Microsoft.Office.Interop.Visio.Shape
        Dim sTemp As String
        Dim sText As String


        s = mvarData
        ' "{10}A{8}B" splits into "", "10}A" and "8}B"; the empty leading entry draws nothing.
        v = s.Split(CChar("{"))
        tableWidth = mvarX2 - mvarX1
        tableHeight = mvarY2 - mvarY1

        ' The divisor counts only the non-empty split entries, which are the rows drawn.
        ' With X1=0, X2=3, Y1=0, Y2=1 and "{10}A;B;C", there is 1 row, so it is 1
        ' high and the cells are 1 wide.
        dblCellHeight = tableHeight / s.Split(New Char() {CChar("{")}, StringSplitOptions.RemoveEmptyEntries).GetLength(0)

        LbY2 = mvarY2
        ' LbY1 and LbY2 are the bottom and top of the current row; both move down by one cell
        ' height after each row.
        LbY1 = LbY2 - dblCellHeight
        For lngRows = 0 To v.GetUpperBound(0)
            If String.IsNullOrEmpty(v(lngRows)) = True Then Continue For
            v1 = v(lngRows).Split(CChar("}"))
            v2 = v1(0).Split(CChar(","))
            ' For "10,bold}A;B;C", v2 is the format list 10 and bold, and v3 holds the cells A, B
            ' and C.
            v3 = v1(1).Split(CChar(";"))

            ' Width is worked out per row: in a table 3 wide, three cells get 1 each and two cells
            ' get 1.5 each.
            cellWidth = tableWidth / v3.GetLength(0)
            LbX1 = mvarX1
            LbX2 = mvarX1 + cellWidth

            ' Reset for each row so that one row's size and style don't carry into the next.
            sFont = 0
            sAttributes = 0
            ' The first format item is the point size. Later items are matched case-insensitively:
            ' bold sets style 1, italic sets 2, and both together in either order give 3. Repeated
            ' and unknown words change nothing.
            For lngCols = 0 To v2.GetUpperBound(0)
                Select Case lngCols
                    Case 0 : sFont = SwInteger.Parse(v2(lngCols), 0, "")
                    Case Else
                        sTemp = v2(lngCols)
                        sText = sTemp.ToLower
                        Select Case sText
                            Case "italic" : If sAttributes = 1 Then sAttributes = 3 Else sAttributes = 2
                            Case "bold" : If sAttributes = 2 Then sAttributes = 3 Else sAttributes = 1
                        End Select
                End Select
            Next

            For lngCols = 0 To v3.GetUpperBound(0)
                cellText = v3(lngCols)
                shpRectangle = shpParent.DrawRectangle(LbX1, LbY1, LbX2, LbY2)
                shpRectangle.Characters.Text = cellText
                shpRectangle.CellsSRC(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionCharacter, Microsoft.Office.Interop.Visio.VisRowIndices.visRowCharacter, Microsoft.Office.Interop.Visio.VisCellIndices.visCharacterSize).FormulaU = String.Format("{0} pt", sFont.ToString)
                ' The style value goes into the character style cell, where Visio reads 1 as bold
                ' and 2 as italic.
                shpRectangle.CellsSRC(Microsoft.Office.Interop.Visio.VisSectionIndices.visSectionCharacter, Microsoft.Office.Interop.Visio.VisRowIndices.visRowCharacter, Microsoft.Office.Interop.Visio.VisCellIndices.visCharacterStyle).FormulaU = String.Format(sAttributes.ToString)
                SwVisioShape.SetCellFormula(shpRectangle, "LineWeight", "0.20 pt")
                ' Cells step right by the row's cell width, so the last cell ends at X2.
                LbX1 = LbX1 + cellWidth
                LbX2 = LbX2 + cellWidth
            Next

            LbY2 = LbY2 - dblCellHeight
            LbY1 = LbY1 - dblCellHeight
        Next

    End Sub

End Class
