' Reads "Decoration" XML elements into typed decoration objects and later draws them onto a Visio
' shape. DsUcDecorationsList.LoadFromXml picks a subclass from each element's Type and skips types
' it does not know. It then merges the decoration by ID with those CTLR.Decorations already holds,
' so a later definition updates an earlier one in place. Decoration carries the shared ID, type
' and rotation, and its DrawOnShape draws nothing. DecorationGraphic overrides it to import a
' file, scale it, rotate it and drop a copy onto the parent shape.
Imports System.Windows.Forms
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Aldenor.Xml

''' <summary>
''' Base for every decoration kind: DsUcDecorationsList matches decorations by its ID and builds
''' them by its type, and subclasses add their own attributes and drawing.
''' </summary>
Public MustInherit Class Decoration
    Public Property DecorationType As DsUcDecorationType
    Public Property DecorationID As String
    Public Property Rotate90 As Boolean

    ''' <summary>
    ''' A missing ID gives an empty string, a missing Type gives Unknown and Rotate90 defaults to
    ''' False. Overrides that skip this base method leave ID and Type unset, which is why the list
    ''' sets them again after loading.
    ''' </summary>
    Public Overridable Sub LoadFromXml(ByVal xmlDecoration As XmlElement)
        DecorationID = SwXml.GetAttributeString(xmlDecoration, "ID", "")
        DecorationType = SwXml.GetAttributeEnum(Of DsUcDecorationType)(xmlDecoration, "Type", DsUcDecorationType.Unknown)
        Rotate90 = SwXml.GetAttributeBoolean(xmlDecoration, "Rotate90", False)
    End Sub

    ''' <summary>
    ''' A decoration kind without an override adds nothing to the shape.
    ''' </summary>
    Public Overridable Sub DrawOnShape(ByVal shpParent As Visio.Shape, ByVal CTLR As DsUcController)

    End Sub

    ' Get the 'UCStencil' stencil document
    Public Function GetStencil(ByVal shpParent As Visio.Shape) As Visio.Document
        ' Looks the stencil up by file name among the documents open in the Visio application that
        ' hosts the parent shape's page.
        Return shpParent.ContainingPage.Application.Documents.Item("UCStencil.vss")
    End Function
End Class

Public Class DsUcDecorationsList
    Inherits List(Of Decoration)

    ''' <summary>
    ''' Linear, case-sensitive search that returns the first match or Nothing; an empty name matches
    ''' a decoration whose ID attribute was absent.
    ''' </summary>
    Public Function FindDecorationByName(ByVal strDecorationName As String) As Decoration
        For Each dec As Decoration In Me
            If dec.DecorationID = strDecorationName Then Return dec
        Next
        Return Nothing
    End Function

    Public Sub LoadFromXml(ByVal xmlDecorations As XmlElement, ByVal CTLR As DsUcController)
        For Each xmlDecoration As XmlElement In SwXml.FindChildElementsByName(xmlDecorations, "Decoration")
            ' Load the correct decoration handler according to its type
            Dim objDecoration As Decoration
            Dim enmDecorationType As DsUcDecorationType = SwXml.GetAttributeEnum(Of DsUcDecorationType)(xmlDecoration, "Type", DsUcDecorationType.Unknown)
            ' Unknown, and any type without a case here, skips the element with Continue For, so a
            ' Nothing decoration never reaches the calls below.
            Select Case enmDecorationType
                Case DsUcDecorationType.Bubble
                    objDecoration = New DecorationBubble
                Case DsUcDecorationType.Broom
                    objDecoration = New DecorationBroom
                Case DsUcDecorationType.ControlPanel
                    objDecoration = New DecorationControlPanel
                Case DsUcDecorationType.CornerCrosshairCircles
                    objDecoration = New DecorationCornerCrosshairCircles
                Case DsUcDecorationType.DConn
                    objDecoration = New DecorationDConn
                Case DsUcDecorationType.DipSwitch
                    objDecoration = New DecorationDipSwitch
                Case DsUcDecorationType.Graphic
                    objDecoration = New DecorationGraphic
                Case DsUcDecorationType.InfoTable
                    objDecoration = New DecorationInfoTable
                Case DsUcDecorationType.Jumper
                    objDecoration = New DecorationJumper
                Case DsUcDecorationType.Label
                    objDecoration = New DecorationLabel
                Case DsUcDecorationType.Line
                    objDecoration = New DecorationLine
                Case DsUcDecorationType.LinkedLabel
                    objDecoration = New DecorationLinkedLabel
                Case DsUcDecorationType.ManualVariable
                    objDecoration = New DecorationManualVariable
                Case DsUcDecorationType.PolyLine
                    objDecoration = New DecorationPolyLine
                Case DsUcDecorationType.Pos3Switch
                    objDecoration = New DecorationPos3Switch
                Case DsUcDecorationType.Rectangle
                    objDecoration = New DecorationRectangle
                Case DsUcDecorationType.Resistor
                    objDecoration = New DecorationResistor
                Case DsUcDecorationType.RJ11
                    objDecoration = New DecorationRJ11
                Case DsUcDecorationType.RS232
                    objDecoration = New DecorationRS232
                Case DsUcDecorationType.RS485
                    objDecoration = New DecorationRS485
                Case DsUcDecorationType.RS485Screws
                    objDecoration = New DecorationRS485Screws
                Case DsUcDecorationType.Wishbone
                    objDecoration = New DecorationWishbone
                Case DsUcDecorationType.PbsHead
                    objDecoration = New DecorationPbsHead
                Case DsUcDecorationType.DoublePbsHead
                    objDecoration = New DecorationDoublePbsHead
                Case DsUcDecorationType.NCNO
                    objDecoration = New DecorationNCNO
                Case DsUcDecorationType.Table
                    objDecoration = New DecorationTable
                Case DsUcDecorationType.UsbSymbol
                    objDecoration = New DecorationUsbSymbol
                Case DsUcDecorationType.UsbPort
                    objDecoration = New DecorationUsbPort
                Case DsUcDecorationType.Unknown
                    objDecoration = Nothing
                    Continue For
                Case DsUcDecorationType.XMenLogo
                    objDecoration = New DecorationXMenLogo
                Case Else
                    objDecoration = Nothing
                    Continue For
            End Select
            ' ID and Type are set again here because an override such as
            ' DecorationGraphic.LoadFromXml reads neither of them.
            objDecoration.LoadFromXml(xmlDecoration)
            objDecoration.DecorationType = enmDecorationType
            objDecoration.DecorationID = Aldenor.Xml.SwXml.GetAttributeString(xmlDecoration, "ID", "")
            ' If the controller already holds a decoration with this ID, that object is reloaded
            ' from this element in place and keeps its class and position, and the new object is
            ' discarded. Attributes missing from the new element go back to their defaults rather
            ' than keeping earlier values. Decorations without an ID all share the empty ID, so a
            ' second one updates the first. Otherwise the new decoration is appended to this list.
            Dim decorationBase = CTLR.Decorations.FindDecorationByName(objDecoration.DecorationID)
            If decorationBase IsNot Nothing Then
                objDecoration = decorationBase
                objDecoration.LoadFromXml(xmlDecoration)
            Else
                Add(objDecoration)
            End If
        Next
    End Sub
End Class

''' <summary>
''' Draws an external drawing file taken from the application's Resources\Universal Controller
''' folder.
''' </summary>
Public Class DecorationGraphic
    Inherits Decoration

    Public Property DecorationFile As String = String.Empty
    Public Property DecorationPinX As Double
    Public Property DecorationPinY As Double
    Public Property DecorationZIndex As Integer
    ''' <summary>
    ''' A value of 0, the default, leaves the imported shape's size unchanged.
    ''' </summary>
    Public Property DecorationReduction As Double

    Public Overrides Sub LoadFromXml(ByVal xmlDecoration As XmlElement)
        DecorationFile = Aldenor.Xml.SwXml.GetAttributeString(xmlDecoration, "File", "")
        DecorationPinX = Aldenor.Xml.SwXml.GetAttributeDouble(xmlDecoration, "PinX", 0)
        DecorationPinY = Aldenor.Xml.SwXml.GetAttributeDouble(xmlDecoration, "PinY", 0)
        DecorationZIndex = Aldenor.Xml.SwXml.GetAttributeInteger(xmlDecoration, "Z-Index", 0)
        DecorationReduction = Aldenor.Xml.SwXml.GetAttributeDouble(xmlDecoration, "Reduction", 0)
        Rotate90 = SwXml.GetAttributeBoolean(xmlDecoration, "Rotate90", False)
    End Sub

    Public Overrides Sub DrawOnShape(ByVal shpParent As Visio.Shape, ByVal CTLR As DsUcController)
        ' Build the path of the decoration file
        Dim strFileName As String = String.Format(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\Universal Controller\{0}", DecorationFile)
        ' Import the decoration file as a new shape
        Dim shpNew As Visio.Shape = shpParent.Import(strFileName)
        ' Expects the Width and Height formulas to read as expression*number. The number after the
        ' first '*' is multiplied by the reduction, and any further '*' parts are dropped. For
        ' example, with Reduction 0.4 the width formula X*0.5 becomes X*0.2.
        If DecorationReduction <> 0 Then
            Dim strWidth As String = Aldenor.Office.SwVisioShape.GetCellFormula(shpNew, "Width")
            Dim strHeight As String = Aldenor.Office.SwVisioShape.GetCellFormula(shpNew, "Height")
            ' Resize
            strWidth = String.Format("{0}*{1}", strWidth.Split("*"c)(0), (CDbl(strWidth.Split("*"c)(1)) * DecorationReduction).ToString)
            strHeight = String.Format("{0}*{1}", strHeight.Split("*"c)(0), (CDbl(strHeight.Split("*"c)(1)) * DecorationReduction).ToString)
            ' Give the shape its new size
            Aldenor.Office.SwVisioShape.SetCellStringValue(shpNew, "Width", strWidth)
            Aldenor.Office.SwVisioShape.SetCellStringValue(shpNew, "Height", strHeight)
        End If
        ' The rotation is applied to the temporary imported shape before the copy is dropped, so
        ' the copy is rotated too.
        If Rotate90 Then shpNew.Rotate90()
        ' Drop a copy of the new shape at its position
        shpParent.Drop(shpNew, DecorationPinX, DecorationPinY)
        ' Delete the temp shape
        shpNew.Delete()
    End Sub
End Class
