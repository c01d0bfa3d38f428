' Wraps one row XML element and gives typed access to its N, IX, T and Del attributes and to its
' child Cell elements, which are found by XPath with the "p" prefix from Schema.NamespaceManager.
' The cell indexer looks a Cell up by its N attribute and, by default, appends a new one when it
' is missing. Each returned SwFlexVisioCell wraps the live element, so edits through it change the
' row's XML directly.
Imports System.Xml.Linq
Imports System.Xml.XPath

Public Class SwFlexVisioRow
#Region "Свойства"
    Public Property Schema As ISwFlexVisioSchema
    Public Property XmlView As XElement
#End Region
#Region "Конструкторы"
    Public Sub New(ByRef schema As ISwFlexVisioSchema, ByRef xView As XElement)
        Me.Schema = schema
        Me.XmlView = xView
    End Sub
#End Region
#Region "Строки"
    Default ReadOnly Property GetCell(strCellName As String, Optional boolCreateIfNotExist As Boolean = True) As SwFlexVisioCell
        Get
            ' The name goes through SwFlexVisio.Quote before it is put into the XPath predicate.
            Dim xCell As XElement = XmlView.XPathSelectElement($"p:Cell[@N={SwFlexVisio.Quote(strCellName)}]", Schema.NamespaceManager)
            If xCell Is Nothing Then
                ' With boolCreateIfNotExist False, a missing cell returns Nothing and the row is
                ' not changed, so callers can check for a cell without adding one.
                If Not boolCreateIfNotExist Then Return Nothing
                ' The new cell is created in VisioSchemaMain so the "p:Cell" lookup finds it next
                ' time; it has only the N attribute and no value yet.
                xCell = New Xelement(Schema.VisioSchemaMain + "Cell", New XAttribute("N", strCellName))
                XmlView.Add(xCell)
            End If
            Return New SwFlexVisioCell(xCell)
        End Get
    End Property

    Public Function GetCells() As List(Of SwFlexVisioCell)
        ' Only direct Cell children are returned, and each call builds new wrapper objects.
        Return XmlView.XPathSelectElements("p:Cell", Schema.NamespaceManager).Select(Function(x) New SwFlexVisioCell(x)).ToList()
    End Function

    Public Property Name As String
        Get
            Return XmlView.Attribute("N")?.Value
        End Get
        Set(value As String)
            XmlView.SetAttributeValue("N", value)
        End Set
    End Property

    Public Property Index As Integer
        Get
            Return Aldenor.Types.SwInteger.Parse(XmlView.Attribute("IX")?.Value, 0, "")
        End Get
        Set(value As Integer)
            XmlView.SetAttributeValue("IX", value)
        End Set
    End Property

    Public Property Type As String
        Get
            Return XmlView.Attribute("T")?.Value
        End Get
        Set(value As String)
            XmlView.SetAttributeValue("T", value)
        End Set
    End Property

    Public Property Delete As Boolean
        Get
            Return Aldenor.Types.SwBoolean.Parse(XmlView.Attribute("Del")?.Value)
        End Get
        Set(value As Boolean)
            ' Del is written as the integer from SwBoolean.ToInteger, not as True/False text.
            XmlView.SetAttributeValue("Del", Aldenor.Types.SwBoolean.ToInteger(value))
        End Set
    End Property

    Public Sub RemoveFromParent()
        ' After removal this object still holds the element, so later edits through it no longer
        ' reach the document.
        XmlView.Remove()
    End Sub
#End Region
End Class
