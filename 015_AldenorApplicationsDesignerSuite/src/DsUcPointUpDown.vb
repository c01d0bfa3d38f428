Imports System.Xml
Imports Aldenor.Types
Imports Aldenor.Xml.SwXml

''' <summary>
''' Point whose wires leave a top or bottom terminal and bend toward the left or right edge.
''' Height is PointHeight terminal heights, plus the offset that keeps its wire outside the
''' previous point's when the two share a terminal.
''' </summary>
Public Class DsUcPointUpDown
    Inherits DsUcPoint

    Public Property mvarX As Double
    Public Overridable Property PointHeight As Double = 1
    Public Property LineBend As DsUcPointLineBend = DsUcPointLineBend.Unknown
    Public Property DiagonalShift As Double
    Public Property SharedTerminalOffset As Double

    Public Overrides Function FlipX() As Boolean
        Return LineBend = DsUcPointLineBend.Left
    End Function

    Public Overloads Function EdgeX(ByVal dblOffsetX As Double) As Double
        Return EdgeX(dblOffsetX, Not FlipX())
    End Function

    ''' <summary>
    ''' X of terminal A's centre (or the stored X without a terminal), moved by the offset toward
    ''' the bend side.
    ''' </summary>
    Public Overloads Property PinX(Optional ByVal dblOffsetX As Double = 0) As Double
        Get
            Dim dblX As Double = mvarX
            If TerminalA IsNot Nothing Then dblX = TerminalA.TerminalCenterX
            Return dblX + dblOffsetX * SwDouble.IIf(FlipX(), -1, 1)
        End Get
        Set(ByVal value As Double)
            mvarX = value
        End Set
    End Property

    ''' <summary>
    ''' Y of terminal A's outer edge (or the controller's edge on Side without a terminal), moved
    ''' by the offset away from the controller.
    ''' </summary>
    Public ReadOnly Property PinY(Optional ByVal dblOffsetY As Double = 0) As Double
        Get
            If TerminalA Is Nothing Then Return EdgeY(dblOffsetY, Not FlipY())
            Return TerminalA.GetTerminalCoordinate(DsUcTerminalSection.OutsideY) + dblOffsetY * SwDouble.IIf(FlipY(), -1, 1)
        End Get
    End Property

    ''' <summary>
    ''' Wire height from the edge: PointHeight terminal heights, plus the shared-terminal offset
    ''' when boolWithSharedTerminalOffset is True.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal boolWithSharedTerminalOffset As Boolean) As Double
        Get
            Dim dblHeight As Double = PointHeight * Controller.TerminalHeight
            If boolWithSharedTerminalOffset Then dblHeight += SharedTerminalOffset
            Return dblHeight
        End Get
    End Property

    Public ReadOnly Property Height As Double
        Get
            Return Me(True)
        End Get
    End Property

    Public ReadOnly Property TotalAlfacodeBlockHeight As Double
        Get
            Return Height
        End Get
    End Property

    ''' <summary>
    ''' When this point shares a terminal with ptOther, the extra height that puts this wire one
    ''' terminal height outside ptOther's; otherwise 0.
    ''' </summary>
    Public Overridable Function SharesTerminalOffset(ByVal ptOther As DsUcPointUpDown) As Double
        If Not (TerminalAID = ptOther.TerminalAID OrElse TerminalAID = ptOther.TerminalBID OrElse _
                (TerminalBID <> String.Empty AndAlso (TerminalBID = ptOther.TerminalAID OrElse TerminalBID = ptOther.TerminalBID))) Then Return 0
        Return System.Math.Max(0, ptOther.Height + Controller.TerminalHeight - Me(False))
    End Function

    Public Overrides Sub LoadFromXml(ByVal xmlPoint As XmlElement, ByVal ptPrevious As DsUcPoint)
        MyBase.LoadFromXml(xmlPoint, ptPrevious)
        LineBend = GetAttributeEnum(Of DsUcPointLineBend)(xmlPoint, "LineBend", LineBend)
        DiagonalShift = GetAttributeDouble(xmlPoint, "DiagonalShift", DiagonalShift)
        SharedTerminalOffset = 0
        If TypeOf ptPrevious Is DsUcPointUpDown Then SharedTerminalOffset = SharesTerminalOffset(CType(ptPrevious, DsUcPointUpDown))
    End Sub

End Class
