' Reads a controller shape definition from XML and uses it to build the shape's drawing in Visio
' and the tabs of a part-properties dialog. LoadFromXml fills the scalar settings from a
' Properties child. It then hands the Terminals, TabPages, Decorations, Actions and UserCells
' children to the matching list objects, passing this controller so they can read its settings.
' DrawShape removes earlier drawing groups from the parent shape, then adds user cells, terminals
' and wires, decorations and actions in that order. The I/O point tables collected from tab pages
' and their sections support the terminal-text lookup.
Imports System.Xml
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Visio
Imports Aldenor.Xml

Public Class DsUcController
    Public Property ShapeClass As String = String.Empty
    Public Property Description As String = String.Empty
    Public Property ShapeVersion As Integer = 1
    ''' <summary>
    ''' Starts as True, but once a Shields element exists it takes that element's attribute, which
    ''' defaults to False, so a Shields element without the attribute turns shield wires off.
    ''' </summary>
    Public ShowShieldWires As Boolean = True
    Public Property Width As Double
    Public Property Height As Double
    Public Property TerminalWidth As Double
    Public Property TerminalHeight As Double
    Public Property DialogWidth As Integer
    Public Property DialogHeight As Integer
    Public Property FloatingLabelTopOffset As Double
    Public Property FloatingLabelBottomOffset As Double
    Public Property BusTypeFormula As String = String.Empty

    Public Property PhysWidth As Double
    Public Property PhysHeight As Double
    Public Property PhysDepth As Double
    Public Property PowerConsumption As Double = 0.0
    Public Property DefaultPartNumber As String = String.Empty
    Public Property PartNumberFilter As String = String.Empty
    Public Property DefaultBomTag As String = String.Empty
    Public Property PanelDevicePartNumber As String = String.Empty

    Public Property StencilFileName As String = String.Empty
    Public Property AlternatePartNumbers As New List(Of String)
    Public Property Terminals As New DsUcTerminalList
    Public Property TabPages As New DsUcTabPageList
    Public Property Decorations As New DsUcDecorationsList
    Public Property Actions As New DsUcActionList
    Public Property UserCells As New DsUcUserCellList

    ''' <summary>
    ''' Set only when a Shields element is present; otherwise both stay at 0.
    ''' </summary>
    Public ShieldWireMessageX As Double
    Public ShieldWireMessageY As Double

    ''' <summary>
    ''' The upper and lower label offsets stay at zero unless a LabelPositions element supplies
    ''' them, and any attribute missing from that element also gives zero.
    ''' </summary>
    Public LabelUpperDeltaX As Double = 0.0
    Public LabelUpperDeltaY As Double = 0.0

    Public LabelLowerDeltaX As Double = 0.0
    Public LabelLowerDeltaY As Double = 0.0
    
    ''' <summary>
    ''' Most reads pass the property's current value as the fallback, so a missing child element
    ''' leaves that property as it was, whether it was a default or an earlier load. Loading a
    ''' second element therefore layers onto the first.
    ''' </summary>
    Public Sub LoadFromXml(ByVal xmlController As System.Xml.XmlElement)
        Dim xmlProperties As XmlElement
        Dim xmlTerminals As XmlElement
        Dim xmlTabPages As XmlElement
        Dim xmlAlternatePartNumbers As XmlElement
        Dim xmlAlternatePartNumber As XmlElement
        Dim xmlFloatingLabels As XmlElement
        Dim xmlUserCells As XmlElement
        '
        ShapeClass = SwXml.GetAttributeString(xmlController, "ShapeClass", "")
        Description = SwXml.GetAttributeString(xmlController, "Description", "")
        StencilFileName = SwXml.GetAttributeString(xmlController, "StencilFileName", "")
        '
        If xmlController Is Nothing Then Exit Sub
        xmlProperties = SwXml.FindChildElementByName(xmlController, "Properties", False)
        If Not xmlProperties Is Nothing Then
            ' Unlike its neighbours, ShapeVersion falls back to the fixed value 1 rather than its
            ' current value.
            ShapeVersion = SwXml.GetChildNodeTextAsInteger(xmlProperties, "ShapeVersion", 1)
            Width = SwXml.GetChildNodeTextAsDouble(xmlProperties, "Width", Width)
            Height = SwXml.GetChildNodeTextAsDouble(xmlProperties, "Height", Height)
            '
            TerminalWidth = SwXml.GetChildNodeTextAsDouble(xmlProperties, "TerminalWidth", TerminalWidth)
            TerminalHeight = SwXml.GetChildNodeTextAsDouble(xmlProperties, "TerminalHeight", TerminalHeight)
            '
            DialogWidth = SwXml.GetChildNodeTextAsInteger(xmlProperties, "DialogWidth", DialogWidth)
            DialogHeight = SwXml.GetChildNodeTextAsInteger(xmlProperties, "DialogHeight", DialogHeight)
            '
            PhysWidth = SwXml.GetChildNodeTextAsDouble(xmlProperties, "PhysWidth", PhysWidth)
            PhysHeight = SwXml.GetChildNodeTextAsDouble(xmlProperties, "PhysHeight", PhysHeight)
            PhysDepth = SwXml.GetChildNodeTextAsDouble(xmlProperties, "PhysDepth", PhysDepth)
            '
            PowerConsumption = SwXml.GetChildNodeTextAsDouble(xmlProperties, "PowerConsumption", PowerConsumption)
            '
            DefaultPartNumber = SwXml.GetChildNodeTextAsString(xmlProperties, "DefaultPartNumber", DefaultPartNumber)
            PartNumberFilter = SwXml.GetChildNodeTextAsString(xmlProperties, "PartNumberFilter", PartNumberFilter)
            DefaultBomTag = SwXml.GetChildNodeTextAsString(xmlProperties, "DefaultBomTag", DefaultBomTag)
            BusTypeFormula = SwXml.GetChildNodeTextAsString(xmlProperties, "BusTypeFormula", BusTypeFormula)
            '
            xmlFloatingLabels = SwXml.FindChildElementByName(xmlProperties, "FloatingLabels", False)
            If Not xmlFloatingLabels Is Nothing Then
                FloatingLabelTopOffset = SwXml.GetChildNodeTextAsDouble(xmlFloatingLabels, "TopOffset", FloatingLabelTopOffset)
                FloatingLabelBottomOffset = SwXml.GetChildNodeTextAsDouble(xmlFloatingLabels, "BottomOffset", FloatingLabelBottomOffset)
            End If
            '
            xmlAlternatePartNumbers = SwXml.FindChildElementByName(xmlProperties, "AlternatePartNumbers", False)
            If Not xmlAlternatePartNumbers Is Nothing Then
                ' The list is replaced only when the element exists, so an empty
                ' AlternatePartNumbers element clears it and a missing one keeps the old entries.
                AlternatePartNumbers.Clear()
                For Each xmlAlternatePartNumber In SwXml.FindChildElementsByName(xmlAlternatePartNumbers, "PartNumber")
                    AlternatePartNumbers.Add(xmlAlternatePartNumber.InnerText)
                Next
            End If
            '
            Dim xmlShields As XmlElement = SwXml.FindChildElementByName(xmlProperties, "Shields", False)
            If Not xmlShields Is Nothing Then
                ShowShieldWires = Aldenor.Xml.SwXml.GetAttributeBoolean(xmlShields, "ShowShieldWires", False)
                ' The default depends on the Width read above, so Width must be loaded first. For
                ' example, Width 4.0 with no MessageX attribute gives 2.0.
                ShieldWireMessageX = Aldenor.Xml.SwXml.GetAttributeDouble(xmlShields, "MessageX", Width * 0.5)
                ShieldWireMessageY = Aldenor.Xml.SwXml.GetAttributeDouble(xmlShields, "MessageY", -0.3)
            End If
            '
            Dim xmlLabelPositions As XmlElement = SwXml.FindChildElementByName(xmlProperties, "LabelPositions", False)
            If Not xmlLabelPositions Is Nothing Then
                LabelLowerDeltaX = Aldenor.Xml.SwXml.GetAttributeDouble(xmlLabelPositions, "LowerDeltaX", 0.0)
                LabelLowerDeltaY = Aldenor.Xml.SwXml.GetAttributeDouble(xmlLabelPositions, "LowerDeltaY", 0.0)
                LabelUpperDeltaX = Aldenor.Xml.SwXml.GetAttributeDouble(xmlLabelPositions, "UpperDeltaX", 0.0)
                LabelUpperDeltaY = Aldenor.Xml.SwXml.GetAttributeDouble(xmlLabelPositions, "UpperDeltaY", 0.0)
            End If
        End If
        ' Each child list receives this controller along with its XML, so what those lists read
        ' can depend on the properties already loaded above.
        xmlTerminals = SwXml.FindChildElementByName(xmlController, "Terminals", False)
        If Not (xmlTerminals Is Nothing) Then
            Terminals.LoadFromXml(xmlTerminals, Me)
        End If
        '
        xmlTabPages = SwXml.FindChildElementByName(xmlController, "TabPages", False)
        If Not (xmlTabPages Is Nothing) Then
            TabPages.LoadFromXml(xmlTabPages, Me)
        End If
        '
        Dim xmlDecorations As XmlElement = SwXml.FindChildElementByName(xmlController, "Decorations", False)
        If Not (xmlDecorations Is Nothing) Then
            Decorations.LoadFromXml(xmlDecorations, Me)
        End If
        '
        Dim xmlActions As XmlElement = SwXml.FindChildElementByName(xmlController, "Actions", False)
        If Not xmlActions Is Nothing Then
            Actions.LoadFromXml(xmlActions, Me)
        End If
        '
        xmlUserCells = SwXml.FindChildElementByName(xmlController, "UserCells", False)
        If Not (xmlUserCells Is Nothing) Then
            UserCells.LoadFromXml(xmlUserCells, Me)
        End If
    End Sub

    ''' <summary>
    ''' Walks the tab pages in order and adds each page's own table before the tables of its
    ''' sections. Only tables with at least one row point are included, so an empty result means no
    ''' I/O points exist anywhere.
    ''' </summary>
    Public Function GetAllIoPointTables() As DsUcTabPageIoPointTableList
        Dim lstIoPointTables As New DsUcTabPageIoPointTableList

        For Each objTabPage As DsUcTabPage In Me.TabPages
            If objTabPage.IoPointTable.TabPageRowPoints.Count > 0 Then lstIoPointTables.Add(objTabPage.IoPointTable)
            For Each objTabPageSection As DsUcTabPageSection In objTabPage.TabPageSections
                If objTabPageSection.IoPointTable.TabPageRowPoints.Count > 0 Then
                    lstIoPointTables.Add(objTabPageSection.IoPointTable)
                End If
            Next
        Next
        Return lstIoPointTables
    End Function

    ''' <summary>
    ''' Rebuilds the whole table list on every call.
    ''' </summary>
    Public Function HasAnyIoPoints() As Boolean
        Return GetAllIoPointTables.Count > 0
    End Function

    ''' <summary>
    ''' Returns the first row point, in table order, whose TerminalAID resolves to a terminal with
    ''' the given text. Points whose terminal ID is not found are skipped. Returns Nothing when no
    ''' point matches.
    ''' </summary>
    Public Function FindIoPointByTerminalText(ByVal strTerminalText As String) As DsUcPoint
        Dim objTerminalB As DsUcTerminalBase
        Dim lstIoTables As DsUcTabPageIoPointTableList = GetAllIoPointTables()
        '
        For Each objTable As DsUcTabPageIoPointTable In lstIoTables
            For Each objRowPoint As DsUcPoint In objTable.TabPageRowPoints
                objTerminalB = Me.Terminals.FindTerminalByID(objRowPoint.TerminalAID)
                If Not (objTerminalB Is Nothing) Then
                    If objTerminalB.TerminalText = strTerminalText Then
                        Return objRowPoint
                    End If
                End If
            Next
        Next
        '
        Return Nothing
    End Function

    Public Function DrawShape(ByVal shpParent As Visio.Shape) As Visio.Shape
        Dim objDrawTerminals As DsUcDrawTerminals
        Dim pgePage As Visio.Page = shpParent.ContainingPage
        '
        For intCount As Integer = 0 To 5
            For Each objShape As Visio.Shape In shpParent.Shapes
                If (objShape.Name.StartsWith("DrawingGroup")) Then
                    Debug.WriteLine(objShape.Name)
                    objShape.Delete()
                End If
            Next
        Next

        ' Terminals
        Me.UserCells.CreateOnShape(shpParent)
        ' The drawer gets both the shape and this controller. Terminals are drawn before the wires
        ' that run to point terminals.
        objDrawTerminals = New DsUcDrawTerminals(shpParent, Me)
        objDrawTerminals.DrawTerminals()
        objDrawTerminals.DrawPointTerminalWires()

        ' Decorations --Additional Terminals, Graphics...
        DrawDecorations(shpParent)
        '
        Me.Actions.CreateOnShape(shpParent)
        '
        Return shpParent
    End Function

    ''' <summary>
    ''' Each decoration draws itself and receives this controller so it can use the controller's
    ''' dimensions and settings.
    ''' </summary>
    Public Sub DrawDecorations(ByVal shpParent As Visio.Shape)
        For Each objDecoration As Decoration In Decorations
            objDecoration.DrawOnShape(shpParent, Me)
        Next
    End Sub

    Public Sub AddTabPages(ByVal frmPartProperties As frmDsPartProperties, ByVal boolShowCellBorders As Boolean)
        ' Takes the first control named TabControl1 found anywhere in the form's control tree. The
        ' lookup fails if no such control exists, and the cast fails if it is not a TabControl.
        Dim tabControl As TabControl = CType(frmPartProperties.Controls.Find("TabControl1", True)(0), TabControl)
        '
        ' Chop any tab pages out of the tab control
        While Not tabControl.TabCount = 2
            tabControl.TabPages.RemoveAt(2)
        End While
        '
        ' Add TabPages per the dictionary
        For Each objTabPage As DsUcTabPage In TabPages
            Dim tbPage As New TabPage(objTabPage.TabName)
            tabControl.TabPages.Add(tbPage)
            objTabPage.CreateTabPageControls(tbPage, boolShowCellBorders)
        Next
        '
        ' Move the Tab Page control to the first tab
        tabControl.SelectedIndex = 0
    End Sub
End Class
