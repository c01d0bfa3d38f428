' Holds one action entry read from XML and writes it onto a Visio shape as an action row. Its
' Action and Menu attributes each default to an empty string when absent.
Imports Aldenor.Office
Imports Aldenor.Xml
Imports System.Xml.XPath
Imports VP = Microsoft.Office.Interop.Visio

Public Class DsUcAction

#Region "Properties"
    Public Property Action As String = String.Empty
    Public Property Menu As String = String.Empty
#End Region

#Region "LoadFromXml, CreateOnShape"
    Public Sub LoadFromXml(xmlAction As System.Xml.XmlElement)
        Me.Action = SwXml.GetAttributeString(xmlAction, "Action", "")
        Me.Menu = SwXml.GetAttributeString(xmlAction, "Menu", "")
    End Sub
    Public Sub CreateOnShape(shpParent As VP.Shape)
        Aldenor.Office.SwVisioShape.CreateActionRow(shpParent, Me.Menu, Me.Action)
    End Sub
#End Region

End Class
