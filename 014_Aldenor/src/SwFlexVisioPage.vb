Imports System.IO.Packaging
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports System.Collections.Generic
Imports System.Xml

''' <summary>
''' Wraps one page. EntryXml is the page's entry in the pages list and Xml is the page's own part.
''' The shape and connect methods read Xml, so LoadXmlFromPart must run first.
''' </summary>
Public Class SwFlexVisioPage
    Implements ISwFlexVisioShapeSheetProvider, ISwFlexVisioShapeProvider, ISwFlexVisioPartXmlOwner
#Region "Родительские отношения"
    Public Property Part As PackagePart
    Public Property ParentDocument As SwFlexVisioDocument
#End Region
#Region "XElement"
    Public Property EntryXml As XElement
#End Region
#Region "XDocument"
    Public Property Xml As XDocument

    Public Sub New(ByRef doc As SwFlexVisioDocument, ByRef part As PackagePart, ByRef xEntry As XElement)
        ParentDocument = doc
        Me.Part = part
        EntryXml = xEntry
    End Sub

    Public Sub LoadXmlFromPart() Implements ISwFlexVisioPartXmlOwner.LoadXmlFromPart
        Xml = SwFlexVisio.GetXMLFromPart(Part)
    End Sub

    Public Sub SaveXmlToPart() Implements ISwFlexVisioPartXmlOwner.SaveXmlToPart
        ' Xml is cleared even when nothing is written for a read-only file. Edits made since
        ' loading are then dropped, and LoadXmlFromPart must run again before more shape work.
        If Part IsNot Nothing AndAlso Xml IsNot Nothing AndAlso Not ParentDocument.ParentFile.IsReadOnly Then SwFlexVisio.SaveXDocumentToPart(Part, Xml)
        Xml = Nothing
    End Sub

    Public Function IsXmlLoaded() As Boolean Implements ISwFlexVisioPartXmlOwner.IsXmlLoaded
        Return Xml IsNot Nothing
    End Function
#End Region
#Region "Свойства"
    Public Property ID As Integer
        Get
            ' There is no null check here, so the entry must carry an ID attribute. The other
            ' attributes fall back to 0 or Nothing.
            Return Aldenor.Types.SwInteger.Parse(Me.EntryXml.Attribute("ID").Value, 0, "")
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
    Public Property Name As String
        Get
            Return EntryXml.Attribute("Name")?.Value
        End Get
        Set(value As String)
            EntryXml.SetAttributeValue("Name", value)
        End Set
    End Property
    Public Property ViewScale As Integer
        Get
            Return Aldenor.Types.SwInteger.Parse(EntryXml.Attribute("ViewScale")?.Value, 0, "")
        End Get
        Set(value As Integer)
            EntryXml.SetAttributeValue("ViewScale", value)
        End Set
    End Property
    Public Property ViewCenterX As Double
        Get
            Return Aldenor.Types.SwDouble.Parse(EntryXml.Attribute("ViewCenterX")?.Value, 0, False)
        End Get
        Set(value As Double)
            EntryXml.SetAttributeValue("ViewCenterX", value)
        End Set
    End Property
    Public Property ViewCenterY As Double
        Get
            Return Aldenor.Types.SwDouble.Parse(EntryXml.Attribute("ViewCenterY")?.Value, 0, False)
        End Get
        Set(value As Double)
            EntryXml.SetAttributeValue("ViewCenterY", value)
        End Set
    End Property
    Public Property RelationshipId As String
        Get
            ' The p:Rel child must exist. Only a missing id attribute is tolerated: reading gives
            ' Nothing and the setter has no effect.
            Return EntryXml.XPathSelectElement("p:Rel", ParentDocument.ParentFile.Schema.NamespaceManager).Attribute(ParentDocument.ParentFile.Schema.VisioSchemaRelationships + "id")?.Value
        End Get
        Set(value As String)
            EntryXml.XPathSelectElement("p:Rel", ParentDocument.ParentFile.Schema.NamespaceManager).Attribute(ParentDocument.ParentFile.Schema.VisioSchemaRelationships + "id")?.SetValue(value)
        End Set
    End Property
#End Region
#Region "XElement и XDocument"
    ''' <summary>
    ''' Возвращает объект для работы с листом параметров страницы.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetShapeSheet() As SwFlexVisioShapeSheet Implements ISwFlexVisioShapeSheetProvider.GetShapeSheet
        ' Even a read adds an empty PageSheet with styles 0 when none exists, so the entry XML
        ' changes on first access.
        Dim frm As XElement = EntryXml.XPathSelectElement("p:PageSheet", ParentDocument.ParentFile.Schema.NamespaceManager)
        If frm Is Nothing Then
            frm = New XElement(ParentDocument.ParentFile.Schema.VisioSchemaMain + "PageSheet", New XAttribute("LineStyle", "0"), New XAttribute("FillStyle", "0"), New XAttribute("TextStyle", "0"))
            EntryXml.Add(frm)
        End If

        Return New SwFlexVisioShapeSheet(ParentDocument.ParentFile.Schema, frm)
    End Function

    ''' <summary>
    ''' Nothing is looked up here; the cell is resolved on its first read or write.
    ''' </summary>
    Public ReadOnly Property GetCell(strPath As String) As SwFlexVisioLazyReadWriteCell
        Get
            Return New SwFlexVisioLazyReadWriteCell(Me, strPath)
        End Get
    End Property

    ''' <summary>
    ''' Получает параметр на листе параметров страницы по пути.
    ''' </summary>
    ''' <param name="strPath">Путь</param>
    ''' <param name="boolCreateIfNotExist">Если True, создает путь, если его не существует</param>
    ''' <returns>Параметр</returns>
    Public Function GetDirectCell(strPath As String, boolCreateIfNotExist As Boolean) As SwFlexVisioCell Implements ISwFlexVisioShapeSheetProvider.GetDirectCell
        Return GetShapeSheet().GetDirectCell(strPath, boolCreateIfNotExist)
    End Function

    ''' <summary>
    ''' Возвращает объекты для работы с фигурами верхнего уровня.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetShapes() As List(Of SwFlexVisioShape) Implements ISwFlexVisioShapeProvider.GetShapes
        Dim lst As New List(Of SwFlexVisioShape)
        ' Only direct children of Shapes are returned; grouped shapes are reached through their
        ' parent shape.
        Dim xShapes As XElement = Xml.XPathSelectElement("/p:PageContents/p:Shapes", ParentDocument.ParentFile.Schema.NamespaceManager)
        If xShapes Is Nothing Then Return lst

        For Each xShape As XElement In xShapes.Elements
            lst.Add(New SwFlexVisioShape(ParentDocument.ParentFile.Schema, Me, xShape))
        Next

        Return lst
    End Function

    ''' <summary>
    ''' Добавляет фигуру на страницу
    ''' </summary>
    ''' <param name="mst">Шаблон фигуры</param>
    ''' <param name="boolUpdateShapeIds">Если True, обновляет все идентификаторы внутри фигуры и ее детей за счет вызова ReassignShapeIds</param>
    ''' <returns>Вставленная фигура</returns>
    Public Function AddShapeFromMaster(ByRef mst As SwFlexVisioMaster, Optional boolUpdateShapeIds As Boolean = True) As SwFlexVisioShape Implements ISwFlexVisioShapeProvider.AddShapeFromMaster
        Dim sh As SwFlexVisioShape = mst.CreateRawShape()
        AddShape(sh, boolUpdateShapeIds)
        Return sh
    End Function

    ''' <summary>
    ''' Вставляет фигуру на страницу
    ''' </summary>
    ''' <param name="shp">Фигура</param>
    ''' <param name="boolUpdateShapeIds">Если True, обновляет все идентификаторы внутри фигуры и ее детей за счет вызова ReassignShapeIds</param>
    Public Sub AddShape(ByRef shp As SwFlexVisioShape, Optional boolUpdateShapeIds As Boolean = True) Implements ISwFlexVisioShapeProvider.AddShape
        shp.Parent = Me
        ' Ids are reassigned before the shape is inserted. A first call to NextShapeId therefore
        ' scans only shapes already on the page, not the ids the master copy carries.
        If boolUpdateShapeIds Then shp.ReassignShapeIds(AddressOf NextShapeId)
        Dim xShapes As XElement = Xml.XPathSelectElement("/p:PageContents/p:Shapes", ParentDocument.ParentFile.Schema.NamespaceManager)
        If xShapes Is Nothing Then
            xShapes = New Xelement(ParentDocument.ParentFile.Schema.VisioSchemaMain + "Shapes")
            Xml.XPathSelectElement("/p:PageContents", ParentDocument.ParentFile.Schema.NamespaceManager).Add(xShapes)
        End If
        xShapes.Add(shp.XmlView)
    End Sub

    ''' <summary>
    ''' Присваивает новые идентификаторы фигурам страницы
    ''' </summary>
    ''' <param name="nextId">Функция присвоения; возвращает новый идентификатор</param>
    Public Sub ReassignShapeIds(nextId As SwFlexVisio.IdGenerator) Implements ISwFlexVisioShapeProvider.ReassignShapeIds
        For Each shp As SwFlexVisioShape In GetShapes()
            shp.ReassignShapeIds(nextId)
        Next
    End Sub

    ''' <summary>
    ''' Применяет саязку фигур с мастерами к этой странице
    ''' </summary>
    ''' <param name="dictMasterIdTranslation">Словарь старого и нового ID</param>
    Public Sub ApplyMasterTranslation(dictMasterIdTranslation As Dictionary(Of Integer, Integer)) Implements ISwFlexVisioShapeProvider.ApplyMasterTranslation
        For Each shp As SwFlexVisioShape In GetShapes()
            shp.ApplyMasterTranslation(dictMasterIdTranslation)
        Next
    End Sub

    ''' <summary>
    ''' Получает фигуру по ее идентификатору
    ''' </summary>
    ''' <param name="intId">ID фигуры</param>
    ''' <returns>Фигура или Nothing, если фигура не найдена</returns>
    Public Function GetShapeById(intId As Integer) As SwFlexVisioShape Implements ISwFlexVisioShapeProvider.GetShapeById
        ' Top-level shapes are checked before their children, and the first match in that order
        ' wins.
        For Each shpTop As SwFlexVisioShape In GetShapes()
            If shpTop.ID = intId Then Return shpTop
            Dim shp As SwFlexVisioShape = shpTop.GetShapeById(intId)
            If shp IsNot Nothing Then Return shp
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Присваивает новый уникальный идентификатор фигуре до сохранения в файл по заданной логике путем постепенного увеличения каждый раз на единицу максимального дефолтного идентификатора страницы. Вызывается единожды на каждой вставляемой фигуре.
    ''' </summary>
    ''' <returns>Уникальный идентификатор фигуры</returns>
    Private Property MaxShapeIdInitialized As Boolean = False
    ''' <summary>
    ''' The counter is seeded once from the page and then only incremented. Shapes added later
    ''' without ReassignShapeIds, and ids edited directly, are not seen by it.
    ''' </summary>
    Private Property MaxShapeId As Integer
    Private Function GetMaxShapeId() As Integer
        'Устанавливаем счетчик на максимальное значение в существующих фигурах
        Dim xShapes As IEnumerable(Of XElement) = Xml.XPathSelectElements("//p:Shape", ParentDocument.ParentFile.Schema.NamespaceManager)
        If xShapes Is Nothing OrElse xShapes.Count = 0 Then Return 0
        Return xShapes.Max(Function(x) Aldenor.Types.SwInteger.Parse(x.Attribute("ID")?.Value, 0, ""))
    End Function
    ''' <summary>
    ''' Example: page ids 1, 5 and 3 give 6 on the first call and 7 on the next. An empty page
    ''' starts at 1.
    ''' </summary>
    Public Function NextShapeId() As Integer
        If Not MaxShapeIdInitialized Then
            MaxShapeId = GetMaxShapeId()
            MaxShapeIdInitialized = True
        End If
        MaxShapeId += 1
        Return MaxShapeId
    End Function

    ''' <summary>
    ''' Возвращает объекты для работы с соединениями на странице
    ''' </summary>
    ''' <returns></returns>
    Public Function GetConnects() As List(Of SwFlexVisioConnect)
        Dim xConnects As XElement = Xml.XPathSelectElement("/p:PageContents/p:Connects", ParentDocument.ParentFile.Schema.NamespaceManager)
        If xConnects Is Nothing Then Return New List(Of SwFlexVisioConnect)
        ' Descendants, not Elements: every element below Connects, at any depth, becomes a
        ' connect.
        Return xConnects.Descendants.Select(Function(x) New SwFlexVisioConnect(x)).ToList()
    End Function
#End Region
End Class
