' Label whose text is not fixed but follows a cell on the parent shape named by PropertyName. It
' reuses the base class's XML loading and CreateLabel, then renames the drawn shape and links its
' text to that cell.
Imports System.Xml
Imports Aldenor.Xml
Imports Microsoft.Office.Interop.Visio
Imports Aldenor.Office

Public Class DecorationLinkedLabel
    Inherits DecorationLabel

    Public Property PropertyName As String = String.Empty

    Public Sub New()
    End Sub

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As XmlElement)
        MyBase.LoadFromXml(xmlDecoration)
        Me.PropertyName = SwXml.GetAttributeString(xmlDecoration, "PropertyName", "")
    End Sub


    Public Overrides Sub DrawOnShape(ByVal shpParent As Shape, ByVal CTLR As DsUcController)
        ' Alignment and border are forced here, overriding whatever the XML set.
        Me.HorizontalAlignment = DecorationLabel.LabelHorizontalAlignment.Center
        Me.ShowBorder = False
        Dim shpLabel As Shape = CreateLabel(shpParent)
        ' Naming uses DecorationID, so labels from different decorations get distinct names.
        shpLabel.Name = "linklabel_" & DecorationID


        ' The parent cell is seeded with the label's Text only when it is missing, so a value
        ' already on the parent is kept.
        If Not SwVisioShape.CellExists(shpParent, PropertyName, False) Then
            SwVisioShape.SetCellStringValue(shpParent, PropertyName, Me.Text)
        End If
        ' The label's text becomes a formula referring to the parent cell, so later edits to that
        ' cell show in the label.
        SwVisioShape.SetTextFormula(shpLabel, "=" & shpParent.NameID & "!" & PropertyName)

    End Sub

End Class
