' Draws an RJ11 jack symbol by dropping the RJ11 master from the parent's stencil at X and Y. It
' then turns the shape to face the chosen side, resizes it and changes its line pattern when the
' loaded settings call for it. LoadFromXml fills the fields, and the public properties can change
' them before DrawOnShape runs.
Imports Aldenor.Xml
Imports Aldenor.Office
Imports Aldenor.Types

Public Class DecorationRJ11
    Inherits Decoration


#Region " Fields "

    Private mvarX As Double
    Private mvarY As Double
    ''' <summary>
    ''' Side picks the rotation; the master's own orientation is kept for Right, for Unknown and for
    ''' any other value.
    ''' </summary>
    Private mvarSide As DsUcTerminalSide
    ''' <summary>
    ''' LoadFromXml uses 0.2 as the fallback width, and DrawOnShape writes the Width cell only when
    ''' the value differs from 0.2.
    ''' </summary>
    Private mvarWidth As Double
    Private mvarDottedLine As Boolean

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

    Public Property Width() As Double
        Get
            Return mvarWidth
        End Get
        Set(ByVal Value As Double)
            mvarWidth = Value
        End Set
    End Property

    Public Property DottedLine() As Boolean
        Get
            Return mvarDottedLine
        End Get
        Set(ByVal Value As Boolean)
            mvarDottedLine = Value
        End Set
    End Property

#End Region

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        mvarX = SwXml.GetAttributeDouble(xmlDecoration, "X", 0)
        mvarY = SwXml.GetAttributeDouble(xmlDecoration, "Y", 0)
        mvarSide = SwXml.GetAttributeEnum(Of DsUcTerminalSide)(xmlDecoration, "Side", DsUcTerminalSide.Unknown)
        mvarWidth = SwXml.GetAttributeDouble(xmlDecoration, "Width", 0.2)
        mvarDottedLine = SwXml.GetAttributeBoolean(xmlDecoration, "DottedLine", False)
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal CTLR As DsUcController)
        Dim shpStencil As Microsoft.Office.Interop.Visio.Document
        Dim shpMaster As Microsoft.Office.Interop.Visio.Master
        Dim shp As Microsoft.Office.Interop.Visio.Shape

        shpStencil = GetStencil(shpParent)
        shpMaster = shpStencil.Masters.Item("RJ11")
        shp = shpParent.Drop(shpMaster, mvarX, mvarY)

        ' Angles are passed in radians: Left turns the shape 180 degrees, Top 90 and Bottom -90,
        ' with counterclockwise being positive in Visio.
        Select Case mvarSide
            Case DsUcTerminalSide.Right
            Case DsUcTerminalSide.Left
                SwVisioShape.SetCellDoubleValue(shp, "Angle", SwMath.DegreesToRadians(180))
            Case DsUcTerminalSide.Top
                SwVisioShape.SetCellDoubleValue(shp, "Angle", SwMath.DegreesToRadians(90))
            Case DsUcTerminalSide.Bottom
                SwVisioShape.SetCellDoubleValue(shp, "Angle", SwMath.DegreesToRadians(-90))
        End Select
        ' At exactly 0.2 the Width cell is left as the master defines it; any other value, such as
        ' 0.3, is written as a fixed width.
        If Me.Width <> 0.2 Then SwVisioShape.SetCellDoubleValue(shp, "Width", Me.Width)

        If Me.DottedLine = True Then
            ' The pattern value is written only when DottedLine is set; otherwise the master's
            ' line pattern stays.
            SwVisioShape.SetCellDoubleValue(shp, "LinePattern", 23)
        End If

    End Sub

End Class
