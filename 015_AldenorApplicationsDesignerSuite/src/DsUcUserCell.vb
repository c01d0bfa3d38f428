' Reads user-defined cells from "Cell" XML elements and writes them as formulas onto a Visio
' shape. DsUcUserCellList.LoadFromXml matches cells by ID without regard to case, so a later
' element with an existing ID replaces that cell's formula in place instead of adding a duplicate.
' CreateOnShape then writes each cell in list order, resolving each formula against the target
' shape through DsUcPoint.
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Aldenor.Xml

Public Class DsUcUserCell
    Public Property ID As String = String.Empty
    Public Property Formula As String = String.Empty

    Public Sub New()
    End Sub

    Public Sub LoadFromXml(ByVal xmlUserCell As XmlElement)
        ID = Aldenor.Xml.SwXml.GetAttributeString(xmlUserCell, "ID", "")
        Dim vsuPoint As New DsUcPoint
        Formula = vsuPoint.GetAttributeFormula(xmlUserCell, "Formula", "")
    End Sub

    Public Sub CreateOnShape(ByVal shpParent As Visio.Shape)
        Dim vsuPoint As New DsUcPoint
        ' An ID such as Total is written to User.Total, while an ID with a dot, such as Prop.Size,
        ' is used as the full cell name.
        If Not ID.Contains(".") Then
            ' Without a section in the ID the cell goes into the User section
            Aldenor.Office.SwVisioShape.SetCellFormula(shpParent, "User." & ID, vsuPoint.ResolveFormula(Formula, shpParent))
        Else
            Aldenor.Office.SwVisioShape.SetCellFormula(shpParent, ID, vsuPoint.ResolveFormula(Formula, shpParent))
        End If
    End Sub
End Class

Public Class DsUcUserCellList
    Inherits List(Of DsUcUserCell)

    Public Sub New()
    End Sub

    Public Function FindByID(ByVal strID As String) As DsUcUserCell
        For Each item As DsUcUserCell In Me
            ' IDs are compared after lower-casing, so Speed and SPEED name the same cell.
            If item.ID.ToLower = strID.ToLower Then Return item
        Next
        Return Nothing
    End Function

    Public Sub LoadFromXml(ByVal xmlUserCells As XmlElement, ByVal controller As DsUcController)
        For Each xmlUserCell As XmlElement In Aldenor.Xml.SwXml.FindChildElementsByName(xmlUserCells, "Cell")
            ' Check if we are overriding a base controller cell
            Dim cell As DsUcUserCell = FindByID(Aldenor.Xml.SwXml.GetAttributeString(xmlUserCell, "ID", ""))
            If cell Is Nothing Then
                cell = New DsUcUserCell
                Add(cell)
            End If
            cell.LoadFromXml(xmlUserCell)
        Next
    End Sub

    Public Sub CreateOnShape(ByVal shpParent As Visio.Shape)
        For Each cell As DsUcUserCell In Me
            cell.CreateOnShape(shpParent)
        Next
    End Sub
End Class
