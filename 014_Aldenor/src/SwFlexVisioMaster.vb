' Wraps one Visio master: the entry element that describes it (ID, names, styles and GUIDs) and
' the XML of the master's own package part, which the constructor loads once. The typed properties
' read and write attributes directly on the entry element. GetShape, SetShape and CreateRawShape
' work on the loaded master XML instead. Save writes only that loaded XML back to MasterPart, so
' shape edits stay in memory until it is called, and it never writes entry attribute changes.
' Every XPath lookup resolves the p prefix through the schema of the parent document's file.
Imports System.IO.Packaging
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports Aldenor.Types


''' <summary>
''' Provides the docking interface between VB.NET and the underlying XML structures and methods
''' </summary>
Public Class SwFlexVisioMaster

#Region "Members"

    Public Property MasterPart As PackagePart
    Public Property ParentDocument As SwFlexVisioDocument
    Public Property EntryXml As XElement
    ''' <summary>
    ''' Parsed from MasterPart only once, in the constructor, so later changes to the part are not
    ''' picked up here, and changes made here reach the part only through Save.
    ''' </summary>
    Public Property Xml As XDocument

#End Region

#Region "Initialize"

    Public Sub New(ByRef doc As SwFlexVisioDocument, ByRef part As PackagePart, ByRef xEntry As XElement)
        ParentDocument = doc
        MasterPart = part
        EntryXml = xEntry
        Xml = SwFlexVisio.GetXMLFromPart(MasterPart)
    End Sub

    Public Sub Save()
        SwFlexVisio.SaveXDocumentToPart(MasterPart, Xml)
    End Sub

#End Region


#Region "Properties"

    Public Property ID As Integer
        Get
            Return SwInteger.Parse(EntryXml.Attribute("ID")?.Value, 0, "")
        End Get
        Set(value As Integer)
            EntryXml.SetAttributeValue("ID", value)
        End Set
    End Property

    Public Property NameU As String
        Get
            Return EntryXml.Attribute("NameU")?.Value
        End Get
        Set(value As String)
            EntryXml.SetAttributeValue("NameU", value)
        End Set
    End Property

    Public Property IsCustomNameU As Boolean
        Get
            Return SwBoolean.Parse(EntryXml.Attribute("IsCustomNameU")?.Value)
        End Get
        Set(value As Boolean)
            ' The boolean is written back in the integer form returned by SwBoolean.ToInteger, not
            ' as True/False text.
            EntryXml.SetAttributeValue("IsCustomNameU", SwBoolean.ToInteger(value))
        End Set
    End Property

    Public Property Prompt As String
        Get
            Return EntryXml.Attribute("Prompt")?.Value
        End Get
        Set(value As String)
            EntryXml.SetAttributeValue("Prompt", value)
        End Set
    End Property

    Public Property RelationshipId As String
        Get
            ' Reads the id attribute, in the relationships namespace, on the entry's p:Rel child,
            ' and returns Nothing when that attribute is absent.
            Return EntryXml.XPathSelectElement("p:Rel", ParentDocument.ParentFile.Schema.NamespaceManager).Attribute(ParentDocument.ParentFile.Schema.VisioSchemaRelationships + "id")?.Value
        End Get
        Set(value As String)
            ' Only overwrites an id attribute that already exists; if the Rel element has none,
            ' the null-conditional call leaves the value unset instead of adding one.
            EntryXml.XPathSelectElement("p:Rel", ParentDocument.ParentFile.Schema.NamespaceManager).Attribute(ParentDocument.ParentFile.Schema.VisioSchemaRelationships + "id")?.SetValue(value)

        End Set
    End Property

    Public Property Name As String
        Get
            Return EntryXml.Attribute("Name")?.Value
        End Get
        Set(value As String)
            EntryXml.SetAttributeValue("Name", value)
        End Set
    End Property

    Public Property IsCustomName As Boolean
        Get
            Return SwBoolean.Parse(EntryXml.Attribute("IsCustomName")?.Value)
        End Get
        Set(value As Boolean)
            EntryXml.SetAttributeValue("IsCustomName", SwBoolean.ToInteger(value))
        End Set
    End Property

    Public Property Type As String
        Get
            Return EntryXml.Attribute("Type")?.Value
        End Get
        Set(value As String)
            EntryXml.SetAttributeValue("Type", value)
        End Set
    End Property

    Public Property LineStyle As Integer
        Get
            Return SwInteger.Parse(EntryXml.Attribute("LineStyle")?.Value, 0, "")
        End Get
        Set(value As Integer)
            EntryXml.SetAttributeValue("LineStyle", value)
        End Set
    End Property

    Public Property FillStyle As Integer
        Get
            Return SwInteger.Parse(EntryXml.Attribute("FillStyle")?.Value, 0, "")
        End Get
        Set(value As Integer)
            EntryXml.SetAttributeValue("FillStyle", value)
        End Set
    End Property

    Public Property TextStyle As Integer
        Get
            Return SwInteger.Parse(EntryXml.Attribute("TextStyle")?.Value, 0, "")
        End Get
        Set(value As Integer)
            EntryXml.SetAttributeValue("TextStyle", value)
        End Set
    End Property

    Public Property UniqueId As Guid
        Get
            ' Guid.Parse throws when the attribute is missing or its text is not a GUID.
            Return Guid.Parse(EntryXml.Attribute("UniqueID")?.Value)
        End Get
        Set(value As Guid)
            EntryXml.SetAttributeValue("UniqueID", value)
        End Set
    End Property

    Public Property BaseId As Guid
        Get
            Return Guid.Parse(EntryXml.Attribute("BaseID")?.Value)
        End Get
        Set(value As Guid)
            EntryXml.SetAttributeValue("BaseID", value)
        End Set
    End Property

#End Region

#Region "Responder"


    Public Function GetShape() As SwFlexVisioShape
        With ParentDocument.ParentFile

            ' Only the first top-level Shape of the master contents is wrapped; any further
            ' top-level shapes are ignored.
            Dim xShape As XElement = Xml.XPathSelectElement("p:MasterContents/p:Shapes/p:Shape", ParentDocument.ParentFile.Schema.NamespaceManager)
            GetShape = New SwFlexVisioShape(.Schema, xShape)

        End With
    End Function

    Public Sub SetShape(ByRef shp As SwFlexVisioShape)

        Dim xShapes As XElement = Xml.XPathSelectElement("/p:MasterContents/p:Shapes", ParentDocument.ParentFile.Schema.NamespaceManager)

        ' RemoveAll clears both the child elements and the attributes of the Shapes element, so
        ' afterwards it holds exactly the one shape given.
        xShapes.RemoveAll()
        With shp
            ' If the shape's XmlView already has a parent, LINQ to XML adds a copy, so later edits
            ' to the caller's element do not reach this master.
            xShapes.Add(.XmlView)
        End With
    End Sub

    Public Function CreateRawShape() As SwFlexVisioShape
        ' Despite its name, xShapes holds the master's first top-level Shape element; its Type
        ' attribute and its nested content feed the new instance shape.
        Dim xShapes As XElement = Xml.XPathSelectElement("/p:MasterContents/p:Shapes/p:Shape", ParentDocument.ParentFile.Schema.NamespaceManager)

        ' The instance shape gets ID 0 and a Master attribute pointing back to this master's entry
        ' ID. The entry must carry NameU, Name and ID, and the master shape must carry Type;
        ' otherwise .Value on a missing attribute throws.
        Dim xRawShape As New XElement(ParentDocument.ParentFile.Schema.VisioSchemaMain + "Shape", New XAttribute("ID", 0), New XAttribute("NameU", EntryXml.Attribute("NameU").Value), New XAttribute("Name", EntryXml.Attribute("Name").Value), New XAttribute("Type", xShapes.Attribute("Type").Value), New XAttribute("Master", EntryXml.Attribute("ID").Value))

        ' Example: the master Shape holds a Cell and a Shapes element containing Shape ID 5.
        ' CreateNode drops the Cell and returns a Shape that wraps Shapes with one stub Shape (ID
        ' 0, MasterShape 5). The loop below moves that Shapes element into the raw shape.
        Dim xMasterShapeNode As XElement = CreateNode(xShapes)

        If xMasterShapeNode Is Nothing = False Then
            For Each element In xMasterShapeNode.Elements
                xRawShape.Add(element)
            Next
        End If

        With ParentDocument.ParentFile
            CreateRawShape = New SwFlexVisioShape(.Schema, xRawShape)
        End With
    End Function

    ''' <summary>
    ''' Recursively rebuilds only the paths that lead to nested Shape elements. A non-shape element
    ''' is kept only when it has Shape descendants, and then as an empty container. Returns Nothing
    ''' when no Shape lies anywhere under the given element.
    ''' </summary>
    Private Function CreateNode(ByVal xMasterShape As XElement) As XElement
        Dim alShapes As New List(Of XElement)

        For Each element As XElement In xMasterShape.Elements

            If element.Name.LocalName.Equals("Shape") Then
                Dim xShape As XElement = CopyShapeElement(element)
                ' Sub-shapes nested inside this sub-shape are collected the same way and appended
                ' under its stub.
                Dim xShapeContent = CreateNode(element)

                If xShapeContent Is Nothing = False Then
                    For Each subElement As XElement In xShapeContent.Elements
                        xShape.Add(subElement)
                    Next
                End If

                alShapes.Add(xShape)
            Else
                Dim xChild As XElement = CreateNode(element)
                If xChild Is Nothing = False Then
                    alShapes.Add(xChild)
                End If
            End If

        Next

        If alShapes.Count <> 0 Then

            ' The container is recreated in the main namespace with only its local name, so the
            ' original's attributes and non-shape content are dropped.
            Dim xReturn = New XElement(ParentDocument.ParentFile.Schema.VisioSchemaMain + xMasterShape.Name.LocalName)

            For Each element As XElement In alShapes
                xReturn.Add(element)
            Next
            Return xReturn
        Else
            Return Nothing
        End If

    End Function

    Private Function CopyShapeElement(ByVal xMasterShape As XElement) As XElement
        ' Each sub-shape stub gets ID 0 and a MasterShape reference to the ID of the master
        ' sub-shape it stands for; the master sub-shape must therefore carry an ID.
        Dim xReturn = New XElement(ParentDocument.ParentFile.Schema.VisioSchemaMain + "Shape", New XAttribute("ID", 0), New XAttribute("MasterShape", xMasterShape.Attribute("ID").Value))

        CopyAttributes(xReturn, xMasterShape, "NameU", "IsCustomNameU", "Name", "IsCustomName", "Type")

        Return xReturn
    End Function

    ''' <summary>
    ''' Copies only the attributes present on the reference element; absent ones are skipped rather
    ''' than written empty.
    ''' </summary>
    Private Sub CopyAttributes(ByRef xTarget As XElement, ByVal xReference As XElement, ByVal ParamArray arrAttrs As String())
        For Each attributeName As String In arrAttrs
            If xReference.Attribute(attributeName) Is Nothing = False Then
                xTarget.Add(New XAttribute(attributeName, xReference.Attribute(attributeName).Value))
            End If
        Next
    End Sub


#End Region

End Class
