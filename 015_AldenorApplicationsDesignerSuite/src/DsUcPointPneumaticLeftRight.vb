' Loads exactly as DsUcPointLeftRight by passing both arguments to MyBase.LoadFromXml, but its
' DrawLines override never calls the base drawing.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Visio

Imports Aldenor.Data.SwDataRows
Imports Aldenor.Math.SwMath
Imports Aldenor.Xml.SwXml

Imports System.Xml

Public Class DsUcPointPneumaticLeftRight : Inherits DsUcPointLeftRight

    Public Overrides Sub LoadFromXml(ByVal xmlPoint As XmlElement, ByVal ptPrevious As DsUcPoint)
        MyBase.LoadFromXml(xmlPoint, ptPrevious)

    End Sub
    Public Overrides Sub DrawLines(ByVal shpParent As Visio.Shape, ByVal visStencil As Visio.Document)
        Stop
    End Sub

End Class
