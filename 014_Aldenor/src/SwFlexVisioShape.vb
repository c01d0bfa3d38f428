' Exposes one Shape element of a Visio XML tree as an object whose properties read and write its
' attributes directly. Cell access goes through lazy read/write cells or through a shape sheet
' built over the same element, and child shapes are the elements under its Shapes child, wrapped
' anew on each call with this shape as Parent. The Parent links form the chain that GetParentPage
' climbs, and AddShape relies on that chain to draw fresh IDs from the owning page. Grouping,
' ungrouping, master ID remapping and recalculation marks all work by moving or editing the shared
' XML.
#Region "Imports"

Imports System.Web.Services
Imports System.Runtime.InteropServices
Imports Aldenor.Types
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports Aldenor.Com
Imports System.Text.RegularExpressions
Imports Ionic.Zip
Imports FlexCel.Core

#End Region

Public Class SwFlexVisioShape
    Implements ISwFlexVisioShapeSheetProvider, ISwFlexVisioShapeProvider, ISwFlexVisioRecalculate

#Region "Properties"

    ''' <summary>
    ''' Set by the three-argument constructor, GetShapes and AddShape; the XML itself holds no back
    ''' reference, so this is the only way upward.
    ''' </summary>
    Public Property Parent As ISwFlexVisioShapeProvider
    Public Property XmlView As XElement
    Public Property Schema As ISwFlexVisioSchema

    ''' <summary>
    ''' A setter given a numeric value writes it as the attribute text; the string setters below
    ''' remove their attribute when given Nothing, because SetAttributeValue removes it on a null
    ''' value.
    ''' </summary>
    Public Property ID As Integer
        Get
            Return SwInteger.Parse(XmlView.Attribute("ID")?.Value)
        End Get
        Set(value As Integer)
            XmlView.SetAttributeValue("ID", value)
        End Set
    End Property
    Public Property Type As String
        Get
            Return XmlView.Attribute("Type")?.Value
        End Get
        Set(value As String)
            XmlView.SetAttributeValue("Type", value)
        End Set
    End Property
    Public Property LineStyle As Integer
        Get
            Return SwInteger.Parse(XmlView.Attribute("LineStyle")?.Value)
        End Get
        Set(value As Integer)
            XmlView.SetAttributeValue("LineStyle", value)
        End Set
    End Property
    Public Property FillStyle As Integer
        Get
            Return SwInteger.Parse(XmlView.Attribute("FillStyle")?.Value)
        End Get
        Set(value As Integer)
            XmlView.SetAttributeValue("FillStyle", value)
        End Set
    End Property
    Public Property TextStyle As Integer
        Get
            Return SwInteger.Parse(XmlView.Attribute("TextStyle")?.Value)
        End Get
        Set(value As Integer)
            XmlView.SetAttributeValue("TextStyle", value)
        End Set
    End Property
    Public Property MasterID As Integer
        Get
            ' Passes -1 as the fallback for a missing Master attribute, which
            ' ApplyMasterTranslation treats as having no master by testing for >= 0.
            Return SwInteger.Parse(XmlView.Attribute("Master")?.Value, -1)
        End Get
        Set(value As Integer)
            XmlView.SetAttributeValue("Master", value)
        End Set
    End Property
    Public Property MasterShape As Integer
        Get
            Return SwInteger.Parse(XmlView.Attribute("MasterShape")?.Value, -1)
        End Get
        Set(value As Integer)
            XmlView.SetAttributeValue("MasterShape", value)
        End Set
    End Property
    Public Property NameU As String
        Get
            Return XmlView.Attribute("NameU")?.Value
        End Get
        Set(value As String)
            XmlView.SetAttributeValue("NameU", value)
        End Set
    End Property
    Public Property Name As String
        Get
            Return XmlView.Attribute("Name")?.Value
        End Get
        Set(value As String)
            XmlView.SetAttributeValue("Name", value)
        End Set
    End Property
    Public Property Group As String
        Get
            Return XmlView.Attribute("Group")?.Value
        End Get
        Set(value As String)
            XmlView.SetAttributeValue("Group", value)
        End Set
    End Property

#End Region

#Region "Create/Get"

    ''' <summary>
    ''' Builds a detached, attribute-less Shape element; it has no Parent until it is passed to
    ''' AddShape.
    ''' </summary>
    Public Sub New(ByRef schema As ISwFlexVisioSchema)
        Me.Schema = schema
        Me.XmlView = New XElement(Schema.VisioSchemaMain + "Shape")
    End Sub

    Public Sub New(ByRef schema As ISwFlexVisioSchema, ByRef xView As XElement)
        Me.Schema = schema
        Me.XmlView = xView
    End Sub

    Public Sub New(ByRef schema As ISwFlexVisioSchema, ByRef parent As ISwFlexVisioShapeProvider, ByRef xView As XElement)
        Me.Schema = schema
        Me.Parent = parent
        Me.XmlView = xView
    End Sub

    ''' <summary>
    ''' Each geometry property returns a new lazy cell through the default property, so no cell
    ''' element is looked up or created until the cell is used.
    ''' </summary>
    Public ReadOnly Property PinX As SwFlexVisioLazyReadWriteCell
        Get
            Return Me("PinX")
        End Get
    End Property

    Public ReadOnly Property PinY As SwFlexVisioLazyReadWriteCell
        Get
            Return Me("PinY")
        End Get
    End Property

    Public ReadOnly Property LocPinX As SwFlexVisioLazyReadWriteCell
        Get
            Return Me("LocPinX")
        End Get
    End Property

    Public ReadOnly Property LocPinY As SwFlexVisioLazyReadWriteCell
        Get
            Return Me("LocPinY")
        End Get
    End Property

    Public ReadOnly Property Width As SwFlexVisioLazyReadWriteCell
        Get
            Return Me("Width")
        End Get
    End Property

    Public ReadOnly Property Height As SwFlexVisioLazyReadWriteCell
        Get
            Return Me("Height")
        End Get
    End Property

    ''' <summary>
    ''' The shape sheet wraps this same element, so cells reached through it are direct children of
    ''' the Shape element.
    ''' </summary>
    Public Function GetShapeSheet() As SwFlexVisioShapeSheet Implements ISwFlexVisioShapeSheetProvider.GetShapeSheet
        Return New SwFlexVisioShapeSheet(Me.Schema, Me.XmlView)
    End Function

    Default Public ReadOnly Property GetCell(strPath As String) As SwFlexVisioLazyReadWriteCell
        Get
            Return New SwFlexVisioLazyReadWriteCell(Me, strPath)
        End Get
    End Property

    Public Function GetDirectCell(strPath As String, boolCreateIfNotExist As Boolean) As SwFlexVisioCell Implements ISwFlexVisioShapeSheetProvider.GetDirectCell
        Return GetShapeSheet().GetDirectCell(strPath, boolCreateIfNotExist)
    End Function

    ''' <summary>
    ''' Any element under Shapes is wrapped, whatever its name; a shape without a Shapes child has
    ''' no subshapes and gets an empty list.
    ''' </summary>
    Public Function GetShapes() As List(Of SwFlexVisioShape) Implements ISwFlexVisioShapeProvider.GetShapes

        Dim shapes As New List(Of SwFlexVisioShape)

        Dim xSubs = XmlView.XPathSelectElement("p:Shapes", Schema.NamespaceManager)
        If xSubs Is Nothing Then Return shapes

        For Each xShape In xSubs.Elements
            shapes.Add(New SwFlexVisioShape(Me.Schema, Me, xShape))
        Next

        Return shapes

    End Function

    ''' <summary>
    ''' The master builds the raw shape and AddShape then attaches it, so the shape ends up with
    ''' this shape as Parent.
    ''' </summary>
    Public Function AddShapeFromMaster(ByRef mst As SwFlexVisioMaster, Optional boolUpdateShapeIds As Boolean = True) As SwFlexVisioShape Implements ISwFlexVisioShapeProvider.AddShapeFromMaster
        Dim shp = mst.CreateRawShape()
        AddShape(shp, boolUpdateShapeIds)
        Return shp
    End Function

    ''' <summary>
    ''' Parent must be set before IDs are reassigned, because GetParentPage walks from the new shape
    ''' up through this shape to find the page; if no page is reached, the shape keeps the IDs it
    ''' came with.
    ''' </summary>
    Public Sub AddShape(ByRef shp As SwFlexVisioShape, Optional boolUpdateShapeIds As Boolean = True) Implements ISwFlexVisioShapeProvider.AddShape
        shp.Parent = Me

        If boolUpdateShapeIds Then
            Dim ownerPage = GetParentPage()
            If ownerPage IsNot Nothing Then shp.ReassignShapeIds(AddressOf ownerPage.NextShapeId)
        End If

        ' The Shapes container is created on first use, so a plain shape turns into a group once
        ' it gets its first child.
        Dim xShapes = XmlView.XPathSelectElement("p:Shapes", Schema.NamespaceManager)
        If xShapes Is Nothing Then
            xShapes = New XElement(Schema.VisioSchemaMain + "Shapes")
            XmlView.Add(xShapes)
        End If
        xShapes.Add(shp.XmlView)
    End Sub

    ''' <summary>
    ''' Example: with the map {5 to 12}, a shape whose Master is 5 becomes 12, while a shape with no
    ''' Master (-1) or an unmapped ID is left alone; every subshape is then handled the same way.
    ''' </summary>
    Public Sub ApplyMasterTranslation(dictMasterIdTranslation As Dictionary(Of Integer, Integer)) Implements ISwFlexVisioShapeProvider.ApplyMasterTranslation
        If MasterID >= 0 AndAlso dictMasterIdTranslation.ContainsKey(MasterID) Then
            MasterID = dictMasterIdTranslation(MasterID)
        End If

        For Each shp In GetShapes()
            shp.ApplyMasterTranslation(dictMasterIdTranslation)
        Next

    End Sub

    ''' <summary>
    ''' Calls the generator once for this shape and then once for each subshape, depth first, so a
    ''' parent is numbered before its children.
    ''' </summary>
    Public Sub ReassignShapeIds(nextId As SwFlexVisio.IdGenerator) Implements ISwFlexVisioShapeProvider.ReassignShapeIds
        ID = nextId()

        For Each shp In GetShapes()
            shp.ReassignShapeIds(nextId)
        Next
    End Sub

    ''' <summary>
    ''' Preorder list: this shape first, then each child followed by all of that child's
    ''' descendants.
    ''' </summary>
    Public Function GetSelfAndAllSubshapes() As List(Of SwFlexVisioShape)
        Dim result As New List(Of SwFlexVisioShape)
        result.Add(Me)
        For Each subShp In GetShapes()
            result.AddRange(subShp.GetSelfAndAllSubshapes())
        Next

        Return result
    End Function

    ''' <summary>
    ''' Searches descendants depth first and returns the first match; this shape's own ID is never
    ''' compared.
    ''' </summary>
    Public Function GetShapeById(intId As Integer) As SwFlexVisioShape Implements ISwFlexVisioShapeProvider.GetShapeById
        For Each shp In GetShapes()
            If shp.ID = intId Then Return shp
            Dim subshape = shp.GetShapeById(intId)
            If subshape IsNot Nothing Then Return subshape
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Compares the MasterShape attribute, the ID of the matching shape inside the master, not this
    ''' shape's own ID.
    ''' </summary>
    Public Function GetSubshapeByMasterId(intId As Integer) As SwFlexVisioShape
        For Each shp In GetShapes()
            If shp.MasterShape = intId Then Return shp
            Dim subshape = shp.GetSubshapeByMasterId(intId)
            If subshape IsNot Nothing Then Return subshape
        Next
        Return Nothing
    End Function

    Public Function HasParent() As Boolean
        Return Me.Parent IsNot Nothing
    End Function

    ''' <summary>
    ''' Uses exact type equality, so a parent whose type merely derives from SwFlexVisioShape is not
    ''' counted as a shape parent.
    ''' </summary>
    Public Function IsSubshape() As Boolean
        Return GetType(SwFlexVisioShape).Equals(Me.Parent?.GetType())
    End Function

    Public Function GetParentShape() As SwFlexVisioShape
        If Me.IsSubshape() Then Return Me.Parent
        Return Nothing
    End Function

    ''' <summary>
    ''' Climbs through parent shapes until it reaches a parent whose type is exactly
    ''' SwFlexVisioPage; a detached shape gives Nothing.
    ''' </summary>
    Public Function GetParentPage() As SwFlexVisioPage
        If Me.IsSubshape() Then Return Me.GetParentShape().GetParentPage()
        If GetType(SwFlexVisioPage).Equals(Me.Parent?.GetType()) Then Return Me.Parent
        Return Nothing
    End Function

    ''' <summary>
    ''' A given document is searched directly; without one the document is reached through the
    ''' owning page, and the result is Nothing if there is no page or no master with this MasterID.
    ''' </summary>
    Public Function GetMasterShape(Optional doc As SwFlexVisioDocument = Nothing) As SwFlexVisioShape
        If doc IsNot Nothing Then Return doc.GetMasterById(Me.MasterID)?.GetShape()
        Return GetParentPage()?.ParentDocument.GetMasterById(Me.MasterID)?.GetShape()
    End Function

    ''' <summary>
    ''' An existing Text element is reused; SetValue replaces all of its child content with the
    ''' single string.
    ''' </summary>
    Public Sub SetText(strText As String)
        Dim xText As XElement = XmlView.XPathSelectElement("p:Text", Schema.NamespaceManager)
        If xText Is Nothing Then
            xText = New XElement(Schema.VisioSchemaMain + "Text", _
                New XElement(Schema.VisioSchemaMain + "pp", New XAttribute("IX", 0)), _
                New XElement(Schema.VisioSchemaMain + "cp", New XAttribute("IX", 0)))
            XmlView.Add(xText)
        End If
        xText.SetValue(strText)
    End Sub

    ''' <summary>
    ''' Value joins the text of all descendant nodes, so text split across inline markers comes back
    ''' as one string.
    ''' </summary>
    Public Function GetText() As String
        Dim xText As XElement = XmlView.XPathSelectElement("p:Text", Schema.NamespaceManager)
        If xText Is Nothing Then
            Return String.Empty
        End If
        Return xText.Value
    End Function

#End Region

#Region "Remove/Ungroup"

    ''' <summary>
    ''' Detaching the XML and clearing Parent go together; if the element is already detached, only
    ''' a debug check that Parent is also empty runs.
    ''' </summary>
    Public Sub RemoveFromParent()
        If XmlView.Parent IsNot Nothing Then
            XmlView.Remove()
            Parent = Nothing
        Else
            Debug.Assert(Parent Is Nothing, "RemoveFromParent() called when internal XML has no parent, but object has assigned parent")
        End If
    End Sub

    ''' <summary>
    ''' GetShapes returns a finished list, so removing each child while looping is safe; children
    ''' move to this shape's parent with their IDs unchanged because AddShape gets False.
    ''' </summary>
    Public Sub Ungroup(boolDeleteParent As Boolean)
        Debug.Assert(Parent IsNot Nothing, "Attempted to ungroup shape without parent")
        If Parent Is Nothing Then Return

        For Each shp In GetShapes()
            shp.RemoveFromParent()
            Parent.AddShape(shp, False)
        Next

        If boolDeleteParent Then RemoveFromParent()
    End Sub

#End Region

#Region "Recalculate"

    ''' <summary>
    ''' The six geometry cells are marked only when no processing instruction exists anywhere in
    ''' this shape's XML, subshapes included.
    ''' </summary>
    Public Sub MarkForRecalculation() Implements ISwFlexVisioRecalculate.MarkForRecalculation
        If Not IsMarkedForRecalculation() Then
            PinX.MarkForRecalculation()
            PinY.MarkForRecalculation()
            Width.MarkForRecalculation()
            Height.MarkForRecalculation()
            LocPinX.MarkForRecalculation()
            LocPinY.MarkForRecalculation()
        End If
    End Sub

    Public Function IsMarkedForRecalculation() As Boolean Implements ISwFlexVisioRecalculate.IsMarkedForRecalculation
        ' A single XProcessingInstruction anywhere below the shape counts as marked, whichever
        ' cell or subshape holds it.
        Return XmlView.DescendantNodes().Where(Function(x) x.GetType().Equals(GetType(XProcessingInstruction))).Count() <> 0
    End Function

#End Region

End Class
