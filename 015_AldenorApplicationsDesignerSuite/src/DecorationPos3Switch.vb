' Places a three-position switch symbol by dropping the 3PosSwitch master from the parent's
' stencil at Left and Top. It then writes the main caption and the three position captions into
' the dropped shape's user cells. LoadFromXml fills every field, so it must run before
' DrawOnShape.
Imports Aldenor.Xml
Imports Aldenor.Office

Public Class DecorationPos3Switch
    Inherits Decoration

#Region " Fields "

    Private mvarTop As Double
    Private mvarLeft As Double
    Private mvarOrientation As DsUcDecorationOrientation

    Private mvarText As String
    Private mvarTextA As String
    Private mvarTextB As String
    Private mvarTextC As String

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As System.Xml.XmlElement)
        mvarTop = SwXml.GetAttributeDouble(xmlDecoration, "Top", 0)
        mvarLeft = SwXml.GetAttributeDouble(xmlDecoration, "Left", 0)
        mvarText = SwXml.GetAttributeString(xmlDecoration, "Text", "")
        mvarTextA = SwXml.GetAttributeString(xmlDecoration, "TextA", "")
        mvarTextB = SwXml.GetAttributeString(xmlDecoration, "TextB", "")
        mvarTextC = SwXml.GetAttributeString(xmlDecoration, "TextC", "")
        mvarOrientation = SwXml.GetAttributeEnum(Of DsUcDecorationOrientation)(xmlDecoration, "Orientation", DsUcDecorationOrientation.Unknown)
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal CTLR As DsUcController)
        Dim shp As Microsoft.Office.Interop.Visio.Shape
        Dim shpStencil As Microsoft.Office.Interop.Visio.Document
        Dim shpMaster As Microsoft.Office.Interop.Visio.Master

        ' The master is found by name, so the stencil that GetStencil returns must contain a
        ' master called 3PosSwitch.
        shpStencil = GetStencil(shpParent)
        shpMaster = shpStencil.Masters.Item("3PosSwitch")

        With shpParent
            shp = .Drop(shpMaster, mvarLeft, mvarTop)
        End With

        ' The captions are written as strings after the drop, replacing whatever those user cells
        ' held in the master; LoadFromXml passes empty strings as their fallbacks.
        SwVisioShape.SetCellStringValue(shp, "User.MyText", mvarText)
        SwVisioShape.SetCellStringValue(shp, "User.MyTextA", mvarTextA)
        SwVisioShape.SetCellStringValue(shp, "User.MyTextB", mvarTextB)
        SwVisioShape.SetCellStringValue(shp, "User.MyTextC", mvarTextC)

    End Sub

End Class
