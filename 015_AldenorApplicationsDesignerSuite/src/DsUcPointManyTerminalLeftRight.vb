' Handles a point that spans several terminals. LoadFromXml sorts the terminal IDs from highest
' top to lowest, keeps each show formula paired with its terminal, and makes the highest terminal
' A before the base load runs. DrawLines draws one line per terminal, each with its own show
' formula. It then adds a label and a shield oval whose Y and height are Visio formulas that
' follow the highest and lowest lines currently shown.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Visio

Imports Aldenor.Data.SwDataRows
Imports Aldenor.Math.SwMath
Imports Aldenor.Office
Imports Aldenor.Types
Imports Aldenor.Xml.SwXml

Imports System.Xml
Imports System.Collections.Generic
#Region "Classes for multiple terminals"
Partial Public Class DsUcPointManyTerminalLeftRight : Inherits DsUcPointTwoTerminalLeftRight

    Public Property TerminalIDs As New List(Of String)
    Public Property ShowFormulas As New List(Of String)

    Public ReadOnly Property Terminal(ByVal strTerminalID As String) As DsUcTerminalBase
        Get
            ' An empty ID returns Nothing without a lookup in the controller's terminals.
            If strTerminalID = String.Empty Then Return Nothing
            Return Controller.Terminals.FindTerminalByID(strTerminalID)
        End Get
    End Property

    Public Overrides Sub LoadFromXml(ByVal xmlPoint As XmlElement, ByVal ptPrevious As DsUcPoint)
        ' XML attribute Terminals MUST be sorted by top of terminals, descending. We will sort again

        Dim strTerminals As String = GetAttributeString(xmlPoint, "Terminals", "")
        ' A missing or empty Terminals attribute ends the load with an XmlException.
        If strTerminals = String.Empty Then Throw New System.Xml.XmlException("The point element has no Terminals attribute.")
        Dim astrTerminals() As String = strTerminals.Split(";")
        Dim adblTerminalTops(astrTerminals.Length - 1) As Double
        Dim adblTerminalTopsOriginal(astrTerminals.Length - 1) As Double
        For i As Integer = 0 To astrTerminals.Length - 1
            Dim objTerminal As DsUcTerminalBase = Me.Terminal(astrTerminals(i))
            adblTerminalTops(i) = objTerminal.TerminalTop
            adblTerminalTopsOriginal(i) = objTerminal.TerminalTop
        Next
        ' This sorts the IDs ascending by top, and Reverse makes the order descending. For
        ' example, T1;T2;T3 with tops 1, 3, 2 becomes T2, T3, T1.
        Array.Sort(adblTerminalTops, astrTerminals)
        ' Sort descending instead of ascending
        Array.Reverse(astrTerminals)
        TerminalIDs.Clear()
        TerminalIDs.AddRange(astrTerminals)

        Dim strShowFormulas() As String = GetAttributeString(xmlPoint, "ShowFormulas", "").Split(";")
        ' The formula list is padded or cut to the terminal count. Padded slots are Nothing, which
        ' equals String.Empty under VB string comparison, so they become "True" below.
        ReDim Preserve strShowFormulas(astrTerminals.Length - 1)
        ' The first tops array has already been reordered, so the untouched copy is used to repeat
        ' the same reordering. With a;b;c, the example above gives b, c, a, each still beside its
        ' terminal.
        Array.Sort(adblTerminalTopsOriginal, strShowFormulas)
        Array.Reverse(strShowFormulas)
        ShowFormulas.Clear()
        ShowFormulas.AddRange(strShowFormulas)

        For i As Integer = 0 To ShowFormulas.Count - 1
            If ShowFormulas(i) = String.Empty Then ShowFormulas(i) = "True"
            GetFormula(ShowFormulas(i))
        Next
        ' The highest terminal becomes terminal A. The base load runs only after this and after
        ' both lists are filled.
        If TerminalIDs.Count > 0 Then TerminalAID = TerminalIDs(0)

        MyBase.LoadFromXml(xmlPoint, ptPrevious)

    End Sub
    Public Overrides Sub DrawLines(ByVal shpParent As Visio.Shape, ByVal visStencil As Visio.Document)

        ' Draw terminal lines
        Dim ashpTerminalLine(TerminalIDs.Count - 1) As Visio.Shape
        Dim strTop As String, strBottom As String

        For i As Integer = 0 To TerminalIDs.Count - 1
            Dim objTerminal As DsUcTerminalBase = Me.Terminal(TerminalIDs(i))
            ashpTerminalLine(i) = shpParent.DrawLine(PinX(0), objTerminal.TerminalCenterY, _
                                                    PinX(0.5), objTerminal.TerminalCenterY)

            ' Terminal lines will be shown if Point is Active
            SwVisioShape.SetCellBooleanValue(ashpTerminalLine(i), "User.Show", True)             ' Exists for all points
            ' User.Show is then overwritten, so a line shows only while the point's Active cell
            ' and its own show formula are both true. The label and shield read these per-line
            ' cells.
            SwVisioShape.SetCellFormula(ashpTerminalLine(i), "Geometry1.NoShow", "NOT(User.Show)")

            ' ShowFormula must be TRUE to draw connector
            SwVisioShape.SetCellFormula(ashpTerminalLine(i), "User.Show", _
                                               "AND(" & _
                                               shpParent.NameID & "!User.Active_" & PointID & "," & _
                                               ResolveFormula(ShowFormulas(i), shpParent) & _
                                               ")")
        Next


        ' Comment
        Dim shpLabel As Visio.Shape = shpParent.Drop(visStencil.Masters("DynamicLabel"), PinX(0.52), _
                                                     Me.Terminal(TerminalIDs(0)).TerminalCenterY / 2 + Me.Terminal(TerminalIDs(TerminalIDs.Count - 1)).TerminalCenterY / 2)

        ' Every side other than Right, Unknown included, pins the label at its right edge.
        SwVisioShape.SetCellFormula(shpLabel, "LocPinX", _
                               "Width*" & SwString.IIf(Side = DsUcTerminalSide.Right, "0", "1"))  ' Right is left, left is right
        ' Labels that return blank do not show
        SwVisioShape.SetCellFormula(shpLabel, "User.Show", _
                                shpParent.NameID & "!User.Active_" & PointID)
        ' strTop grows inward through the @ placeholder, so its outermost IF tests the first
        ' (highest) terminal. strBottom wraps outward, so its outermost IF tests the last (lowest)
        ' terminal. With lines L0 at 5 and L1 at 4: strTop = IF(L0!User.Show, 5, IF(L1!User.Show,
        ' 4, 0)) and strBottom = IF(L1!User.Show, 4, IF(L0!User.Show, 5, 0)).
        strTop = "@"
        strBottom = "0"

        For i As Integer = 0 To ashpTerminalLine.Length - 1
            strTop = strTop.Replace("@", "IF(" & _
            ashpTerminalLine(i).NameID & _
            "!User.Show, " & _
            Me.Terminal(TerminalIDs(i)).TerminalCenterY & _
            ",@)")
            strBottom = "IF(" & _
            ashpTerminalLine(i).NameID & _
            "!User.Show, " & _
            Me.Terminal(TerminalIDs(i)).TerminalCenterY & _
            "," & strBottom & _
            ")"
        Next

        strTop = strTop.Replace("@", "0")

        SwVisioShape.SetCellFormula(shpLabel, "User.Top", strTop)
        SwVisioShape.SetCellFormula(shpLabel, "User.Bottom", strBottom)
        ' This PinY formula replaces the drop position: 4.5 in the example, 4 if only L1 shows,
        ' and 0 if no line shows.
        SwVisioShape.SetCellFormula(shpLabel, "PinY", "User.Top/2+User.Bottom/2")
        Me.AddTwoTagIoPointTextFormulaToShape(shpParent, shpLabel)

        ' The oval is 0.04 wide, centred on PinX(0.5 - ShieldXMargin). It first spans the outer
        ' terminals with 0.03 to spare at each end.
        Dim ovlShield As Visio.Shape = shpParent.DrawOval(PinX(0.5 - ShieldXMargin + 0.02), _
                                                          Me.Terminal(TerminalIDs(0)).TerminalCenterY + 0.03, _
                                                          PinX(0.5 - ShieldXMargin - 0.02), _
                                                          Me.Terminal(TerminalIDs(TerminalIDs.Count - 1)).TerminalCenterY - 0.03)

        SwVisioShape.SetCellBooleanValue(ovlShield, "Geometry1.NoFill", True)             ' Only outline
        SwVisioShape.SetCellBooleanValue(ovlShield, "User.Show", True)             ' Exists for all points
        SwVisioShape.SetCellFormula(ovlShield, "Geometry1.NoShow", "NOT(User.Show)")

        SwVisioShape.SetCellFormula(ovlShield, "User.Top", strTop)
        SwVisioShape.SetCellFormula(ovlShield, "User.Bottom", strBottom)
        SwVisioShape.SetCellFormula(ovlShield, "PinY", "User.Top/2+User.Bottom/2")
        ' The height is re-derived from the shown lines with the same margins, so top 5 and bottom
        ' 4 give 1.06.
        SwVisioShape.SetCellFormula(ovlShield, "Height", "User.Top-User.Bottom+0.06")
        ' The shield shows only while the parent's Active and ShowShield cells for this point are
        ' both true.
        SwVisioShape.SetCellFormula(ovlShield, "User.Show", _
                                 "AND(" & _
                                 shpParent.NameID & "!User.Active_" & PointID & "," & _
                                 shpParent.NameID & "!User.ShowShield_" & PointID & _
                                 ")")

    End Sub

End Class
#End Region
