' Places a point beside a terminal on one side of a Visio shape. LoadFromXml reads the text prefix
' and border flag, and when there is no terminal A it also reads the point's own X offset, Y and
' side. DrawLines then draws a connector, an add-on and a text label from those values. Every X
' goes through PinX and EdgeX as an offset measured from the point's edge. Y is terminal A's
' center when there is one, else the stored Y.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Visio

Imports Aldenor.Data.SwDataRows
Imports Aldenor.Math.SwMath
Imports Aldenor.Office
Imports Aldenor.Types
Imports Aldenor.Xml.SwXml

Imports System.Xml
Partial Public Class DsUcPointLeftRight : Inherits DsUcPoint

    Public Property mvarX As Double
    Public Property mvarY As Double
    Public Property TextPrefix As String = String.Empty
    Public Property ShowTextBorder As Boolean

    ''' <summary>
    ''' The two-argument EdgeX gets True only for Right, so Left and Unknown are treated alike.
    ''' </summary>
    Public Overloads Function EdgeX(ByVal dblOffsetX As Double) As Double
        Return EdgeX(dblOffsetX, Side = DsUcTerminalSide.Right)
    End Function
    ''' <summary>
    ''' A zero offset means "use the stored offset", so PinX(0) is EdgeX(mvarX). A nonzero offset
    ''' replaces mvarX rather than adding to it: with mvarX = 0.1, PinX(0) passes 0.1 and PinX(0.5)
    ''' passes 0.5. The setter ignores its argument.
    ''' </summary>
    Public Overloads Property PinX(Optional ByVal dblOffsetX As Double = 0) As Double
        Get
            If dblOffsetX = 0 Then
                dblOffsetX = mvarX
            End If
            Return EdgeX(dblOffsetX)
        End Get
        Set(ByVal value As Double)
            mvarX = value
        End Set
    End Property

    ''' <summary>
    ''' PinX with that offset, so Me(0.5) is the X half an inch out from the point's edge.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal dblOffsetX As Double) As Double
        Get
            ' Me(0) is therefore the stored-offset position, not the bare edge.
            Return PinX(dblOffsetX)
        End Get
    End Property

    ''' <summary>
    ''' While TerminalA is set, the value the setter wrote to mvarY is kept but not returned.
    ''' </summary>
    Public Overridable Property PinY As Double
        Get
            If TerminalA IsNot Nothing Then
                Return TerminalA.TerminalCenterY
            Else
                Return mvarY
            End If
        End Get
        Set(ByVal value As Double)
            mvarY = value
        End Set
    End Property

    Public Overrides Sub LoadFromXml(ByVal xmlPoint As XmlElement, ByVal ptPrevious As DsUcPoint)
        MyBase.LoadFromXml(xmlPoint, ptPrevious)
        TextPrefix = GetAttributeString(xmlPoint, "TextPrefix", "Note: ")
        ShowTextBorder = GetAttributeBoolean(xmlPoint, "ShowTextBorder", False)
        ' Bordered text drops the prefix, so the default "Note: " appears only on unbordered
        ' labels.
        If ShowTextBorder Then TextPrefix = ""
        ' This test runs after the base load, so it sees whatever TerminalA that load left.
        ' XOffset reaches mvarX through the PinX setter.
        If TerminalA Is Nothing Then
            ' No terminal A
            PinX = GetAttributeDouble(xmlPoint, "XOffset", 0)
            PinY = GetAttributeDouble(xmlPoint, "Y", 0)
            Side = GetAttributeEnum(Of DsUcTerminalSide)(xmlPoint, "Side", DsUcTerminalSide.Unknown)
        End If
    End Sub
    Public Overrides Sub DrawLines(ByVal shpParent As Visio.Shape, ByVal visStencil As Visio.Document)

        Const SpaceAddOnToTextPrefix As Double = 0.02  ' X Offset from Add on line, and from note line

        ' The connector ends at PinX(0.5), which is also where the add-on is dropped.
        Dim shpConnector As Visio.Shape = shpParent.DrawLine(PinX(0), PinY, PinX(0.5), PinY)
        SwVisioShape.SetCellBooleanValue(shpConnector, "User.Show", True)             ' Exists for all points
        SwVisioShape.SetCellFormula(shpConnector, "Geometry1.NoShow", "NOT(User.Show)")    ' Dynamic connector
        ShowShape(shpConnector, shpParent)

        ' Drop add on line
        DrawAddOn(shpParent, visStencil, PinX(0.5), PinY, "A")

        ' Most of the times comment has prefix and puts space between point and prefix
        Dim dblXFromAddOn As Double = SpaceAddOnToTextPrefix
        ' With a border the label starts at the add-on end, PinX(0.5); without one it starts at
        ' PinX(0.52).
        If ShowTextBorder Then dblXFromAddOn = 0

        ' A nonempty TextFormula wins, and AddOnA is read only when TextFormula is empty.
        If TextFormula <> String.Empty Then
            ' Text
            Dim shpText As Visio.Shape = shpParent.Drop(visStencil.Masters("DynamicLabel"), _
                                                    PinX(0.5 + dblXFromAddOn), PinY)

            ' Left pins the label at its right edge (Width*1), so the text extends leftward from
            ' the pin. Every other side pins the left edge.
            SwVisioShape.SetCellFormula(shpText, "LocPinX", _
                                   "Width*" & SwString.IIf(Side = DsUcTerminalSide.Left, "1", "0"))  ' Right and Left connectors
            SwVisioShape.SetCellBooleanValue(shpText, "User.ShowTextBorder", ShowTextBorder)
            ShowShape(shpText, shpParent)
            ' The prefix is added only when the resolved text is not an empty string, so an empty
            ' value gives an empty label rather than a lone prefix.
            SwVisioShape.SetCellFormula(shpText, "User.Text", _
                                   "If(NOT(STRSAME(" & ResolveFormula(TextFormula, shpParent) & ",""""))," & _
                                        """" & TextPrefix & """&" & _
                                        ResolveFormula(TextFormula, shpParent) & "," & _
                                   """"")")
        Else
            ' AddOnA is read from the xml member, not an argument. A missing attribute counts as
            ' Text, so a label is dropped unless another add-on is named.
            If GetAttributeEnum(Of DsUcPointTerminalAddOn)(xml, "AddOnA", DsUcPointTerminalAddOn.Text) = DsUcPointTerminalAddOn.Text Then
                ' Text
                Dim shpText As Visio.Shape = shpParent.Drop(visStencil.Masters("DynamicLabel"), _
                                                        PinX(0.5 + dblXFromAddOn), PinY)

                SwVisioShape.SetCellFormula(shpText, "LocPinX", _
                                       "Width*" & SwString.IIf(Side = DsUcTerminalSide.Left, "1", "0"))  ' Right and Left connectors
                ShowShape(shpText, shpParent)

                ' In this branch the text comes from AddTwoTagIoPointTextFormulaToShape, and no
                ' User.ShowTextBorder cell is set.
                AddTwoTagIoPointTextFormulaToShape(shpParent, shpText)
            End If
        End If

    End Sub

End Class
