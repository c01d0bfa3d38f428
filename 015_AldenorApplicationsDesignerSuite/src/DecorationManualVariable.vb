' Draws a small manual-variable marker into a Visio shape: an unfilled circle 0.2 across whose
' bounding box has its top-left corner at Left and Top, a short diagonal stroke inside it, and a
' centered text label just above it.
Imports Aldenor.Office
Imports Aldenor.Xml

Public Class DecorationManualVariable
    Inherits Decoration


#Region " Fields "

    Private mvarTop As Double
    Private mvarLeft As Double
    Private mvarText As String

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
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Microsoft.Office.Interop.Visio.Shape, ByVal CTLR As DsUcController)
        Dim shp As Microsoft.Office.Interop.Visio.Shape
        Dim DL As DecorationLabel

        With shpParent
            ' With Left = 1 and Top = 2, the circle's box spans x 1 to 1.2 and y 1.8 to 2, and the
            ' stroke runs from (1.07, 1.87) to (1.13, 1.93).
            shp = .DrawOval(mvarLeft, mvarTop - 0.2, mvarLeft + 0.2, mvarTop)
            SwVisioShape.SetCellIntegerValue(shp, "FillPattern", 0)
            .DrawLine(mvarLeft + 0.07, mvarTop - 0.13, mvarLeft + 0.13, mvarTop - 0.07)
        End With

        DL = New DecorationLabel
        DL.DrawLabel(shpParent, mvarText, 4, mvarLeft - 0.05, mvarTop + 0.05, DecorationLabel.LabelHorizontalAlignment.Center, False, False)
    End Sub

End Class
