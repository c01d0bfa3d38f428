' Places an RS232 port symbol by dropping the RS232 master from the parent's stencil with its pin
' at X and Y. No rotation, text or formatting is changed afterwards.
Imports Aldenor.Xml
Imports Aldenor.Office
Imports Aldenor.Types

Public Class DecorationRS232
    Inherits Decoration


#Region " Fields "

    Private mvarX As Double
    Private mvarY As Double

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' LoadFromXml reads X and Y from XML with 0 as their fallback, and these properties can change
    ''' them before DrawOnShape runs.
    ''' </summary>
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

#End Region

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        mvarX = SwXml.GetAttributeDouble(xmlDecoration, "X", 0)
        mvarY = SwXml.GetAttributeDouble(xmlDecoration, "Y", 0)
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal CTLR As DsUcController)
        Dim shp As Microsoft.Office.Interop.Visio.Shape
        Dim shpStencil As Microsoft.Office.Interop.Visio.Document
        Dim shpMaster As Microsoft.Office.Interop.Visio.Master

        shpStencil = GetStencil(shpParent)
        shpMaster = shpStencil.Masters.Item("RS232")
        ' The dropped shape is held only in a local variable, and nothing else is set on it.
        shp = shpParent.Drop(shpMaster, mvarX, mvarY)
    End Sub

End Class
