' Places an RS485 port symbol by dropping the RS485 master from the parent's stencil at X and Y,
' rotating it to the chosen side and passing it a caption. Side is handled as in the RJ11
' decoration, with an added text-alignment value written to the shape's user cells for the two
' vertical sides.
Imports Aldenor.Xml
Imports Aldenor.Office
Imports Aldenor.Types

Public Class DecorationRS485
    Inherits Decoration


#Region " Fields "

    Private mvarX As Double
    Private mvarY As Double
    Private mvarSide As DsUcTerminalSide

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Properties "

    Public Property X() As Double
        Get
            Return mvarX
        End Get
        Set(ByVal Value As Double)
            mvarX = Value
        End Set
    End Property

    Public Property Y() As Double
        Get
            Return mvarY
        End Get
        Set(ByVal Value As Double)
            mvarY = Value
        End Set
    End Property

    Public Property Side() As DsUcTerminalSide
        Get
            Return mvarSide
        End Get
        Set(ByVal Value As DsUcTerminalSide)
            mvarSide = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other values, this is an auto-property. LoadFromXml sets it with an empty
    ''' fallback, and DrawOnShape always writes it to User.Text.
    ''' </summary>
    Public Property Text() As String

#End Region

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        mvarX = SwXml.GetAttributeDouble(xmlDecoration, "X", 0)
        mvarY = SwXml.GetAttributeDouble(xmlDecoration, "Y", 0)
        mvarSide = SwXml.GetAttributeEnum(Of DsUcTerminalSide)(xmlDecoration, "Side", DsUcTerminalSide.Unknown)
        Text = SwXml.GetAttributeString(xmlDecoration, "Text", "")
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal CTLR As DsUcController)
        Dim shpStencil As Microsoft.Office.Interop.Visio.Document
        Dim shpMaster As Microsoft.Office.Interop.Visio.Master
        Dim shp As Microsoft.Office.Interop.Visio.Shape

        shpStencil = GetStencil(shpParent)
        shpMaster = shpStencil.Masters.Item("RS485")
        shp = shpParent.Drop(shpMaster, mvarX, mvarY)

        ' Right, Unknown and any other value keep the master's angle and alignment; only Top and
        ' Bottom set User.TextAlignment, to 0 and 2 respectively.
        Select Case mvarSide
            Case DsUcTerminalSide.Right
            Case DsUcTerminalSide.Left
                SwVisioShape.SetCellDoubleValue(shp, "Angle", SwMath.DegreesToRadians(180))
            Case DsUcTerminalSide.Top
                SwVisioShape.SetCellDoubleValue(shp, "Angle", SwMath.DegreesToRadians(90))
                SwVisioShape.SetCellIntegerValue(shp, "User.TextAlignment", 0)
            Case DsUcTerminalSide.Bottom
                SwVisioShape.SetCellDoubleValue(shp, "Angle", SwMath.DegreesToRadians(-90))
                SwVisioShape.SetCellIntegerValue(shp, "User.TextAlignment", 2)
        End Select

        ' Written after the rotation for every side, so an empty Text writes an empty string over
        ' the master's value.
        SwVisioShape.SetCellStringValue(shp, "User.Text", Text)

    End Sub

End Class
