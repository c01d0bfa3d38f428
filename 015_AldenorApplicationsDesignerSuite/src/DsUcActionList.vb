' A list of action entries built from the Action child elements of an XML element, then written in
' list order as action rows on one Visio shape.
Imports System.Xml
Imports Aldenor.Xml
Imports Aldenor.Office
Imports System.Xml.XPath
Imports Microsoft.Office.Interop.Visio

Public Class DsUcActionList
    Inherits System.Collections.Generic.List(Of DsUcAction)

    Public Sub LoadFromXml(xmlDecorations As System.Xml.XmlElement, CTLR As DsUcController)
        Dim newAction As DsUcAction
        ' Each entry found is appended, so entries already in the list stay and loading twice
        ' duplicates them.
        For Each xmlAction As System.Xml.XmlElement In SwXml.FindChildElementsByName(xmlDecorations, "Action")
            newAction = New DsUcAction
            newAction.LoadFromXml(xmlAction)
            Me.Add(newAction)
        Next
    End Sub
    Public Sub CreateOnShape(shpParent As Microsoft.Office.Interop.Visio.Shape)
        For Each e As DsUcAction In Me
            e.CreateOnShape(shpParent)
        Next
    End Sub
End Class
