' Wraps one Section element of a shape's XML and finds its Row and Cell children by N name or IX
' index through XPath with the schema's p prefix. Each lookup can append a missing element to the
' end of the section, so a read with the default create flag can change the XML. Returned row and
' cell objects wrap the same XElement, so edits made through them land in this section's tree.
#Region "Imports"

Imports System.Web.Services
Imports System.Runtime.InteropServices
Imports Aldenor.Types
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports Aldenor.Com
Imports Ionic.Zip

#End Region

Public Class SwFlexVisioSection

    Public Property XmlView As XElement
    Public Property Schema As ISwFlexVisioSchema

    Sub New(ByRef schema As ISwFlexVisioSchema, ByRef xView As XElement)
        Me.Schema = schema
        Me.XmlView = xView
    End Sub

    ''' <summary>
    ''' Matches the first Row whose N equals the quoted name; with boolCreateIfNotExist False a
    ''' missing row gives Nothing and the XML is left unchanged.
    ''' </summary>
    Public Function GetRowByName(strRowName As String, Optional boolCreateIfNotExist As Boolean = True) As SwFlexVisioRow
        Dim xRow As XElement = XmlView.XPathSelectElement(String.Format("p:Row[@N={0}]", SwFlexVisio.Quote(strRowName)), Schema.NamespaceManager)
        If xRow Is Nothing Then
            If boolCreateIfNotExist Then
                xRow = New XElement(Schema.VisioSchemaMain + "Row", New XAttribute("N", strRowName))
                XmlView.Add(xRow)
            Else
                Return Nothing
            End If
        End If

        Return New SwFlexVisioRow(Me.Schema, xRow)
    End Function

    ''' <summary>
    ''' Same pattern keyed on the IX attribute; a newly created row carries only IX and no N.
    ''' </summary>
    Public Function GetRowByIndex(intIndex As Integer, Optional boolCreateIfNotExist As Boolean = True) As SwFlexVisioRow
        Dim xRow As XElement = XmlView.XPathSelectElement(String.Format("p:Row[@IX={0}]", SwFlexVisio.Quote(intIndex)), Schema.NamespaceManager)
        If xRow Is Nothing Then
            If boolCreateIfNotExist Then
                xRow = New XElement(Schema.VisioSchemaMain + "Row", New XAttribute("IX", intIndex))
                XmlView.Add(xRow)
            Else
                Return Nothing
            End If
        End If

        Return New SwFlexVisioRow(Me.Schema, xRow)
    End Function

    Public Function GetRows() As List(Of SwFlexVisioRow)
        ' Wraps each direct Row child in document order; a section with no rows gives an empty
        ' list.
        Return XmlView.XPathSelectElements("p:Row", Schema.NamespaceManager).Select(Function(x) New SwFlexVisioRow(Me.Schema, x)).ToList()
    End Function

    ''' <summary>
    ''' Searches only Cell elements that are direct children of the section, not cells inside its
    ''' rows.
    ''' </summary>
    Public Function GetCell(strCellName As String, Optional boolCreateIfNotExist As Boolean = True) As SwFlexVisioCell
        Dim xCell As XElement = XmlView.XPathSelectElement(String.Format("p:Cell[@N={0}]", SwFlexVisio.Quote(strCellName)), Schema.NamespaceManager)
        If xCell Is Nothing Then
            If boolCreateIfNotExist Then
                xCell = New XElement(Schema.VisioSchemaMain + "Cell", New XAttribute("N", strCellName))
                XmlView.Add(xCell)
            Else
                Return Nothing
            End If
        End If

        Return New SwFlexVisioCell(xCell)
    End Function

End Class
