' Generates Visio drawings of block diagrams through Visio COM interop. CreateDocument starts
' Visio, makes a document from a template and opens a stencil whose named masters every later Drop
' call uses; FinishDocument deletes the template's first page and closes that stencil once all
' pages exist. LayoutVisioPage drops one shape per block with DropGcmBlock, then repeatedly
' arranges them through a layout table, adjusting columns, zoom and sub-pages, before routing
' connectors and saving each block's position to a database. The index page functions read those
' saved positions back with SQL and print them as tabbed text in index shapes, and VEO group pages
' hold grids of text blocks. ExternalPointerBlockCount and ExternalPointerBlocks are shared state:
' LayoutVisioPage resets them, DropGcmBlock fills them, and the layout loop stacks and groups the
' shapes collected in them.
Imports System.Math
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Types

Namespace PmToBeMoved

  ''' <summary>
  ''' Each instance holds one Visio application, one generated document and one open stencil.
  ''' CreateDocument must run before any page or drop method, because they all dereference VisApp,
  ''' VisDoc or VisStencil.
  ''' </summary>
  Public Class PmVisioDocument
    ' This class is responsible for working with Visio documents

    Private mvarTemplateVsdFileName As String
    Public Property TemplateVsdFileName() As String
      Get
        Return Me.mvarTemplateVsdFileName
      End Get
      Set(ByVal Value As String)
        Me.mvarTemplateVsdFileName = Value
      End Set
    End Property

    ''' <summary>
    ''' First page of the generated document as it came from the template. New pages are added after
    ''' it, and FinishDocument deletes it.
    ''' </summary>
    Private mvarTemplatePage As Visio.Page
    Public Property TemplatePage() As Visio.Page
      Get
        Return Me.mvarTemplatePage
      End Get
      Set(ByVal Value As Visio.Page)
        Me.mvarTemplatePage = Value
      End Set
    End Property

    ''' <summary>
    ''' Visio application object created by CreateDocument. CreateNewPage activates its first
    ''' window, and LayoutVisioPage sets it visible.
    ''' </summary>
    Private mvarVisApp As Visio.Application
    Public Property VisApp() As Visio.Application
      Get
        Return Me.mvarVisApp
      End Get
      Set(ByVal Value As Visio.Application)
        Me.mvarVisApp = Value
      End Set
    End Property

    ''' <summary>
    ''' Document created from the template; CreateNewPage appends every layout, VEO and index page
    ''' to it.
    ''' </summary>
    Private mvarVisDoc As Visio.Document
    Public Property VisDoc() As Visio.Document
      Get
        Return Me.mvarVisDoc
      End Get
      Set(ByVal Value As Visio.Document)
        Me.mvarVisDoc = Value
      End Set
    End Property

    Private mvarVisPage As Visio.Page

    ''' <summary>
    ''' Stencil document opened by CreateDocument. The Drop methods and ConnectShapes look up
    ''' masters in it by name, so it has to stay open until FinishDocument closes it.
    ''' </summary>
    Private mvarVisStencil As Visio.Document
    Public Property VisStencil() As Visio.Document
      Get
        Return Me.mvarVisStencil
      End Get
      Set(ByVal Value As Visio.Document)
        Me.mvarVisStencil = Value
      End Set
    End Property

    Private mvarMasterConnectorShape As Visio.Master

    ''' <summary>
    ''' Written into the RouteStyle cell of each page's PageSheet by CreateNewPage. It must
    ''' therefore be set before pages are created; pages made earlier keep the old value.
    ''' </summary>
    Private mvarRouteStyle As Integer
    Public Property RouteStyle() As Integer
      Get
        Return Me.mvarRouteStyle
      End Get
      Set(ByVal value As Integer)
        Me.mvarRouteStyle = value
      End Set
    End Property

    ''' <summary>
    ''' Running count of external pointer lists drawn for the current page. DropGcmBlock increments
    ''' it before turning it into the list's reference code, so the first list on a page gets the
    ''' code for 1. LayoutVisioPage sets it back to 0 at the start of each page.
    ''' </summary>
    Private mvarExternalPointerBlockCount As Integer
    Public Property ExternalPointerBlockCount() As Integer
      Get
        Return Me.mvarExternalPointerBlockCount
      End Get
      Set(ByVal value As Integer)
        Me.mvarExternalPointerBlockCount = value
      End Set
    End Property

    ''' <summary>
    ''' Every external pointer list shape that DropGcmBlock drew for the current page, in drawing
    ''' order. It must hold a list before DropGcmBlock draws one; LayoutVisioPage ensures this by
    ''' assigning a new empty list per page.
    ''' </summary>
    Private mvarExternalPointerBlocks As List(Of Visio.Shape)
    Public Property ExternalPointerBlocks() As List(Of Visio.Shape)
      Get
        Return Me.mvarExternalPointerBlocks
      End Get
      Set(ByVal value As List(Of Visio.Shape))
        Me.mvarExternalPointerBlocks = value
      End Set
    End Property

    ''' <summary>
    ''' Only stores the template path; no Visio application is created until CreateDocument.
    ''' </summary>
    Public Sub New(strTemplateVsdFileName As String)
      Me.TemplateVsdFileName = strTemplateVsdFileName
    End Sub

    ''' <summary>
    ''' Returns an empty string on success or the exception message on failure, and never throws.
    ''' Properties assigned before the failing step keep their values, so a failure while opening
    ''' the stencil still leaves VisApp and VisDoc set.
    ''' </summary>
    Public Function CreateDocument() As String
      ' Create a new Visio document

      Dim strError As String = String.Empty
      Try
        ' A new application object is created on every call, and the helper is asked to minimize
        ' it right away.
        Me.VisApp = New Visio.ApplicationClass
        Aldenor.Office.SwVisioApplication.Minimize(Me.VisApp)
        ' Documents.Add with a template file path creates a new document based on that template
        ' rather than opening the template itself.
        Me.VisDoc = CType(CType(Me.VisApp, Visio.IVApplication).Documents, Visio.IVDocuments).Add(Me.TemplateVsdFileName)
        Dim visIVDocument As Visio.IVDocument = CType(Me.VisDoc, Visio.IVDocument)
        ' With fit-on-pages on and one page across and one down, each drawing page prints scaled
        ' onto a single sheet.
        visIVDocument.PrintFitOnPages = True
        visIVDocument.PrintPagesAcross = 1
        visIVDocument.PrintPagesDown = 1

        ' Load the common stencil and get a reference the master block
        Me.TemplatePage = CType(visIVDocument.Pages, Visio.IVPages).Item(1)
        ' The stencil is loaded from the Resources folder beside the running application, so the
        ' file has to be present there. A failure to open it lands in the returned message.
        Me.VisStencil = CType(CType(Me.VisApp, Visio.IVApplication).Documents, Visio.IVDocuments).Open(SwFile.ApplicationPathWithTrailingSlash() & "Resources\Gcm_Converter.vss")

      Catch ex As Exception
        ' Callers must test the returned string, because no exception leaves this method.
        strError = ex.Message

      End Try
      Return strError

    End Function

    ''' <summary>
    ''' Call once, after the last page is built: it deletes the template page and closes the
    ''' stencil, after which any Drop call would fail. Both steps share one Try with an empty
    ''' handler, so errors are discarded, and if deleting the page fails the stencil is not closed
    ''' either.
    ''' </summary>
    Public Sub FinishDocument()
      Try
        CType(Me.TemplatePage, Visio.IVPage).Delete(0)
        CType(Me.VisStencil, Visio.IVDocument).Close()

      Catch ex As Exception

      End Try
    End Sub

    ''' <summary>
    ''' Activates the application's first window, appends a page to VisDoc, names it and sets
    ''' routing cells on its PageSheet. The page is returned by assigning to the function name.
    ''' Every page builder in this class gets its pages here, so all of them take the current
    ''' RouteStyle.
    ''' </summary>
    Public Function CreateNewPage(strPageName As String) As Visio.Page
      ' Makes the application's first window active before the page is added. LayoutVisioPage
      ' later groups shapes through the application's ActiveWindow, so that window is the one it
      ' works in.
      CType(CType(Me.VisApp, Visio.IVApplication).Windows, Visio.IVWindows).Item(1).Activate()

      Dim objPageObject As Object
      ' Pages.Add comes back as an untyped Object here, so it is cast to Page before use.
      objPageObject = CType(CType(Me.VisDoc, Visio.IVDocument).Pages, Visio.IVPages).Add
      CreateNewPage = CType(objPageObject, Visio.Page)

      CType(CreateNewPage, Visio.IVPage).Name = strPageName

      ' Turn on layout routing
      SwVisioShape.SetCellIntegerValue(CType(CreateNewPage, Visio.IVPage).PageSheet, "RouteStyle", Me.RouteStyle)
      ' LineToNodeX and LineToNodeY set the clearance that Visio's routing keeps between
      ' connectors and shapes, here 0.25 page units on both axes.
      SwVisioShape.SetCellDoubleValue(CType(CreateNewPage, Visio.IVPage).PageSheet, "LineToNodeX", 0.25)
      SwVisioShape.SetCellDoubleValue(CType(CreateNewPage, Visio.IVPage).PageSheet, "LineToNodeY", 0.25)
    End Function

    ''' <summary>
    ''' Sets the page size from the fixed PmVisioPageParameters width and height, and writes 3 into
    ''' DrawingSizeType. LayoutVisioPage applies its zoom through PmVisioPageParameters.SetPageZoom
    ''' rather than through this method.
    ''' </summary>
    Public Sub SetPageZoom(visPage As Visio.Page, dblPageZoom As Double)
      SwVisioShape.SetCellDoubleValue(CType(visPage, Visio.IVPage).PageSheet, "PageWidth", PmVisioPageParameters.PageWidth)
      SwVisioShape.SetCellDoubleValue(CType(visPage, Visio.IVPage).PageSheet, "PageHeight", PmVisioPageParameters.PageHeight)
      SwVisioShape.SetCellIntegerValue(CType(visPage, Visio.IVPage).PageSheet, "DrawingSizeType", 3)
    End Sub

    ''' <summary>
    ''' Drops the stencil's Title Block master with its pin at the page origin and writes the system
    ''' name into the Prop.B22 field. Callers use the returned wrapper to fill the remaining fields.
    ''' Ruler marks are added separately by DrawTitleBlockRulers, which LayoutVisioPage calls only
    ''' after the page's final layout.
    ''' </summary>
    Public Function DropTitleBlock(visPage As Visio.Page, strPageSystemName As String, boolDrawRulers As Boolean) As SwVisioShape

      Dim visIVMasters As Visio.IVMasters
      visIVMasters = CType(Me.VisStencil, Visio.IVDocument).Masters
      Dim mstTitleBlock As Visio.Master
      mstTitleBlock = visIVMasters.Item("Title Block")
      Dim visIVPage As Visio.IVPage
      visIVPage = CType(visPage, Visio.IVPage)

      Dim visTBShape As Visio.Shape
      visTBShape = visIVPage.Drop(mstTitleBlock, 0, 0)

      Dim swshpTitleBlock As SwVisioShape
      swshpTitleBlock = New SwVisioShape(visTBShape)
      swshpTitleBlock.SetCellStringValue("Prop.B22", strPageSystemName)

      Return swshpTitleBlock

    End Function

    ''' <summary>
    ''' Drops numbered Ruler Mark masters into the title block shape, using coordinates in the title
    ''' block's local frame. It places one pair per whole unit of scaled width along the bottom and
    ''' top edges, and one rotated pair per whole unit of height along the left and right edges.
    ''' Example: width 11 and height 8.5 give Floor(11 × 0.9263) = Floor(10.19) = 10 column pairs
    ''' labelled 1 to 10, and Floor(8.5) = 8 row pairs labelled 1 to 8.
    ''' </summary>
    Public Sub DrawTitleBlockRulers(swshpTitleBlock As SwVisioShape)

      Dim visIVMasters As Visio.IVMasters
      visIVMasters = CType(Me.VisStencil, Visio.IVDocument).Masters
      Dim mstRulerMark As Visio.Master
      mstRulerMark = visIVMasters.Item("Ruler Mark")

      ' Only this share of the title block width is divided into column marks. The right-hand row
      ' marks are placed at the same scaled width rather than at the block's full width.
      Dim dblLeftRightMarginWidth As Double = 0.9263

      Dim dblTotalWidth As Double
      dblTotalWidth = swshpTitleBlock.Width * dblLeftRightMarginWidth
      Dim dblTotalHeight As Double
      dblTotalHeight = swshpTitleBlock.Height

      Dim intNumCol As Integer
      ' Fractional width is dropped, so a title block narrower than 1 / 0.9263 units gets no
      ' column marks at all.
      intNumCol = CInt(Math.Floor(dblTotalWidth))

      Dim i As Integer
      For i = 1 To intNumCol

        Dim visRulerMark As Visio.Shape
        ' Each column mark sits at i − 0.5, the middle of unit cell i, so with 10 columns the
        ' marks run from x = 0.5 to 9.5. The same x is reused for the top-edge copy at y = height.
        visRulerMark = swshpTitleBlock.Shape.Drop(mstRulerMark, i - 0.5, 0)
        Dim swRulerMark As SwVisioShape
        swRulerMark = New SwVisioShape(visRulerMark)
        visRulerMark.Text = i.ToString

        visRulerMark = swshpTitleBlock.Shape.Drop(mstRulerMark, i - 0.5, dblTotalHeight)
        swRulerMark = New SwVisioShape(visRulerMark)
        visRulerMark.Text = i.ToString
      Next i

      Dim intNumRow As Integer
      ' The same truncation applies here: a title block 0.9 units tall gets no row marks, because
      ' the loop runs from 1 to 0.
      intNumRow = CInt(Math.Floor(dblTotalHeight))

      For i = 1 To intNumRow
        Dim visRulerMark As Visio.Shape
        visRulerMark = swshpTitleBlock.Shape.Drop(mstRulerMark, 0, i - 0.5)
        ' Rotated a quarter turn so the left and right edge labels run along the vertical edges.
        visRulerMark.Rotate90()
        Dim swRulerMark As SwVisioShape
        swRulerMark = New SwVisioShape(visRulerMark)
        visRulerMark.Text = i.ToString

        visRulerMark = swshpTitleBlock.Shape.Drop(mstRulerMark, dblTotalWidth, i - 0.5)
        visRulerMark.Rotate90()
        swRulerMark = New SwVisioShape(visRulerMark)
        visRulerMark.Text = i.ToString
      Next i

    End Sub

    ''' <summary>
    ''' Builds one block shape and sizes it for its longer side of inputs or outputs. It drops a row
    ''' subshape per input on the left edge and per output on the right edge, then deletes the
    ''' connection points each row does not need. It also labels pointers that lead off the page,
    ''' draws external pointer lists for outputs read from other pages, and gathers parameter notes.
    ''' Side effects feed the rest of the layout: each input and output attribute gets VisShape set
    ''' for ConnectGcmBlocks. Same-page pointers raise LayoutConnectsToLeft on this block and
    ''' LayoutConnectsToRight on the target, and external lists are counted and collected in the
    ''' shared fields.
    ''' </summary>
    Public Function DropGcmBlock(visPage As Visio.Page, block As VeltaLiaAsdBlockNode, blocksAll As VeltaLiaAsdBlockList, collPageRootBlocks As VeltaLiaAsdBlockList, dblXPos As Double, dblYPos As Double, boolShowBlockNotes As Boolean, boolMinimizeParameters As Boolean) As Visio.Shape

      Dim mstGcmBlock As Visio.Master = CType(Me.VisStencil, Visio.IVDocument).Masters.Item("Gcm Block")
      Dim mstGcmInputRow As Visio.Master = CType(Me.VisStencil, Visio.IVDocument).Masters.Item("Gcm Block Input")
      Dim mstGcmOutputRow As Visio.Master = CType(Me.VisStencil, Visio.IVDocument).Masters.Item("Gcm Block Output")
      Dim mstExternalPointerList As Visio.Master = CType(Me.VisStencil, Visio.IVDocument).Masters.Item("External Pointer List")
      Dim mstExternalPointerList2 As Visio.Master = CType(Me.VisStencil, Visio.IVDocument).Masters.Item("External Pointer List 2")

      ' Dropped straight onto the page at the caller's position. LayoutVisioPage passes (5, 5) and
      ' moves every block later.
      Dim visBlock As Visio.Shape = CType(visPage, Visio.IVPage).Drop(mstGcmBlock, dblXPos, dblYPos)
      Dim swBlock As New SwVisioShape(visBlock)

      ' Only these four formats set Prop.BlockType; any other format leaves that field as the
      ' master defines it.
      Select Case block.BlockFormat
        Case VeltaLiaAsdBlockFormat.Original, VeltaLiaAsdBlockFormat.OldSchool
          swBlock.SetCellStringValue("Prop.BlockType", block.BlockType.Value)

        Case VeltaLiaAsdBlockFormat.None, VeltaLiaAsdBlockFormat.Database
          swBlock.SetCellStringValue("Prop.BlockType", block.BlockTypeAndTypeIndex)
      End Select

      swBlock.SetCellStringValue("Prop.BlockName", block.BlockName.Value)

      ' Add rows for each output and input attribute
      Dim intInputPointCount As Integer = 0
      Dim intOutputPointCount As Integer = 0
      Dim intParameterPointCount As Integer = 0
      ' The first pass only counts attributes by type, so the block height is known before any row
      ' is dropped.
      For Each attr As VeltaLiaAsdBlockAttributeNode In block.Attributes
        Select Case attr.AttributeType.Value
          Case VeltaLiaAsdBlockAttributeType.Input : intInputPointCount += 1
          Case VeltaLiaAsdBlockAttributeType.Output : intOutputPointCount += 1
          Case VeltaLiaAsdBlockAttributeType.Parameter : intParameterPointCount += 1
        End Select
      Next attr

      ' Each row is 0.1 high, and the larger side decides. Example: 3 inputs and 5 outputs give
      ' 0.5, so the block height is 0.25 + 0.5 + 0.13 = 0.88; a block with no inputs or outputs is
      ' 0.38 high.
      Dim dblMaxInpOutPointHeight As Double = 0.1 * Math.Max(intInputPointCount, intOutputPointCount)
      Dim dblBlockHeight As Double = 0.25 + dblMaxInpOutPointHeight + 0.13
      swBlock.SetCellDoubleValue("Height", dblBlockHeight)
      ' Width is read after the height change and is used as the local x of every output row,
      ' which puts outputs on the right edge.
      Dim dblWidth As Double = swBlock.GetCellDoubleValue("Width")
      ' These page coordinates anchor the external pointer lists: PinY minus Height, and PinX plus
      ' half the width. Example: PinX 5, PinY 5, width 1 and height 0.88 give 5.5 and 4.12, so a
      ' list goes at x = 5.75 and at y = 4.12 plus the row's local PinY.
      Dim dblPinY As Double = swBlock.GetCellDoubleValue("PinY") - swBlock.GetCellDoubleValue("Height")
      Dim dblPinX As Double = swBlock.GetCellDoubleValue("PinX") + swBlock.GetCellDoubleValue("Width") / 2

      Dim sNotes As New StringBuilder()
      ' Eight slots each (indices 0 to 7), filled by MergeOssParameters for OSS blocks and joined
      ' with semicolons into the OCC and VAC note lines. Slots left unset join as empty text.
      Dim asOccsd(7) As String
      Dim asVacsd(7) As String

      ' Now add additional input/output rows
      intInputPointCount = 0
      ' The counters are reset so the second pass can use them as 1-based row indices for
      ' placement.
      intOutputPointCount = 0
      Dim dblYPosition As Double
      For Each attr As VeltaLiaAsdBlockAttributeNode In block.Attributes
        Select Case attr.AttributeType.Value
          Case VeltaLiaAsdBlockAttributeType.Input
            intInputPointCount += 1
            ' Rows are stacked downward under a 0.25 header. Example: with block height 0.88,
            ' input 1 sits at local y 0.53, input 2 at 0.43, and so on in steps of 0.1.
            dblYPosition = dblBlockHeight - (0.25 + intInputPointCount * 0.1)
            Dim visRow As Visio.Shape
            ' Shape.Drop on the block puts the row into the block's local coordinates, with x = 0
            ' as the left edge.
            visRow = visBlock.Drop(mstGcmInputRow, 0, dblYPosition)

            Dim swRow As SwVisioShape
            swRow = New SwVisioShape(visRow)
            ' We want to show the name
            swRow.SetCellStringValue("Prop.AttributeName", attr.AttributeName.Value)

            ' Keeping the row shape on the attribute is what lets ConnectGcmBlocks glue connectors
            ' to this input later.
            attr.VisShape = visRow

            ' A literal input shows its value as text, hides its end point and has connection
            ' points 1 and 0 deleted.
            If attr.ValueIsPointer = False Then
              swRow.SetCellStringValue("Prop.AttributeValue", attr.AttributeValue.Value)
              ' ignore whether or not it's displayed from the database
              swRow.SetCellIntegerValue("Prop.ShowEndPoint", 0)
              ' delete connection row and export parameter row (must be deleted from bottom up)
              visRow.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, 1)
              ' Row 1 goes before row 0 because deleting row 0 first would renumber the old row 1
              ' to 0, and the second call would then hit the wrong row.
              visRow.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, 0)
            Else
              ' Point To attribute

              Dim block1 As VeltaLiaAsdBlockNode
              ' Resolved against all blocks, not just this page's, so a pointer to a block on
              ' another page still resolves. Nothing sends the row to the broken-link styling
              ' further down.
              block1 = attr.ValueAsPointedToBlock(blocksAll, "")
              If block1 Is Nothing = False Then
                Dim block1PageRoot As VeltaLiaAsdBlockNode
                block1PageRoot = block1.GraphPageRootBlock

                ' A leading minus sign on the pointer value turns on the row's invert circle.
                If attr.AttributeValue.Value.StartsWith("-") Then
                  swRow.SetCellBooleanValue("Prop.ShowInvertCircle", True)
                End If

                ' The target counts as on this page when its page root is the same object as this
                ' block's page root, or is one of the roots combined onto this page. Only
                ' connection point 0 is deleted, so the former point 1 becomes point 0, which is
                ' the index ConnectGcmBlocks glues inputs to.
                If block1PageRoot Is block.GraphPageRootBlock OrElse collPageRootBlocks.Contains(block1.GraphPageRootBlock) = True Then
                  swRow.SetCellStringValue("Prop.AttributeValue", attr.AttributeValue.Value)
                  visRow.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, 0)
                  ' Up the attribute's layout count
                  block.LayoutConnectsToLeft += 1
                  block1.LayoutConnectsToRight += 1
                Else
                  ' Off-page pointers are labelled with where the target lives and have connection
                  ' points 1 and 0 deleted, so no connector is drawn to them. Example for the
                  ' page-number formats: a target whose page root has LayoutPageNumber 4 shows
                  ' "[Pg 4] " followed by the raw pointer value.
                  Select Case block.BlockFormat
                    Case VeltaLiaAsdBlockFormat.Original, VeltaLiaAsdBlockFormat.OldSchool
                      swRow.SetCellStringValue("Prop.AttributeValue", "[" & block1PageRoot.BlockName.Value & "] " & attr.AttributeValue.Value)

                    Case VeltaLiaAsdBlockFormat.None, VeltaLiaAsdBlockFormat.Database
                      ' LayoutPageNumber is printed as it stands, so page roots need their page
                      ' numbers assigned before blocks that point across pages are drawn.
                      swRow.SetCellStringValue("Prop.AttributeValue", "[Pg " & block1PageRoot.LayoutPageNumber.ToString & "] " & attr.AttributeValue.Value)

                  End Select
                  ' delete export parameter row (must be deleted from bottom up)
                  swRow.SetCellIntegerValue("Prop.ShowEndPoint", 0)
                  visRow.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, 1)
                  visRow.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, 0)
                End If
              Else
                ' An unresolved pointer keeps its raw text and gets line pattern 2 and line color
                ' 2, the same pair ConnectGcmBlocks uses for inputs whose target attribute is
                ' missing. Its connection points 1 and 0 are deleted.
                swRow.SetCellStringValue("Prop.AttributeValue", attr.AttributeValue.Value)
                ' Set linePattern and linecolor to indicate a null pointer
                swRow.SetCellIntegerValue("LinePattern", 2)
                swRow.SetCellIntegerValue("LineColor", 2)
                visRow.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, 1)
                visRow.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, 0)
              End If
            End If

            ' For LOGIC blocks, an input named DINPn is paired with the attribute INVTn: "DINP3"
            ' gives Mid from character 5 = "3" and looks up "INVT3". The text after DINP must
            ' convert with CInt; otherwise the conversion throws out of DropGcmBlock.
            If block.BlockType.Value = "LOGIC" Then
              If attr.AttributeName.Value.StartsWith("DINP") Then
                ' DINP attributes may have an "INVT attribute to indicted that they are actually inverted
                Dim intAttrNum As Integer = CInt(Mid(attr.AttributeName.Value, 5))
                Dim attrInverted As VeltaLiaAsdBlockAttributeNode = block.Attributes("INVT" & intAttrNum.ToString)
                If attrInverted Is Nothing = False AndAlso attrInverted.AttributeValue.Value = "INVERT" Then
                  swRow.SetCellIntegerValue("Prop.ShowInvertCircle", 1)
                End If
              End If
            End If

          Case VeltaLiaAsdBlockAttributeType.Output
            intOutputPointCount += 1
            dblYPosition = dblBlockHeight - (0.25 + intOutputPointCount * 0.1)
            Dim visRow As Visio.Shape
            ' Output rows are dropped at the block's width, on its right edge, using the same 0.1
            ' step as inputs, so input n and output n share a height.
            visRow = visBlock.Drop(mstGcmOutputRow, dblWidth, dblYPosition)

            Dim swRow As SwVisioShape
            swRow = New SwVisioShape(visRow)
            ' We want to show the name
            swRow.SetCellStringValue("Prop.AttributeName", attr.AttributeName.Value)
            ' ignore whether or not it's displayed from the database
            swRow.SetCellStringValue("Prop.AttributeValue", "")

            attr.VisShape = visRow

            ' For LOGIC blocks, an output whose name ends in DV shows the invert circle when the
            ' block's INOUT attribute is INVERT.
            If block.BlockType.Value = "LOGIC" Then
              If attr.AttributeName.Value.EndsWith("DV") Then
                ' Look for a INOUT attribute with a value of INVERT.  If it exists, show an inverted output circle on the output
                Dim attrInOut As VeltaLiaAsdBlockAttributeNode = block.Attributes("INOUT")
                If attrInOut Is Nothing = False AndAlso attrInOut.AttributeValue.Value = "INVERT" Then
                  swRow.SetCellIntegerValue("Prop.ShowInvertCircle", 1)
                End If
              End If
            End If


            ' Remove endpoint if there is no external pointer list to be drawn
            ' Delete one row if there is an endpount
            ' Delete two rows if there is an external pointer list to be drawn
            Dim collExternalPointers As New ArrayList
            ' Scans the block's GraphLinksRev for links whose DestAttribute is this output, and
            ' splits them by the SourceBlock's page root. A root outside this page's roots puts
            ' the link into collExternalPointers; a root on this page only raises the on-page
            ' count.
            Dim intNumExternalPointersInPage As Integer = 0
            For Each link As PmGraphLink In block.GraphLinksRev
              If link.DestAttribute Is attr Then
                If collPageRootBlocks.Contains(link.SourceBlock.GraphPageRootBlock) = False Then
                  collExternalPointers.Add(link)
                Else
                  intNumExternalPointersInPage += 1
                End If
              End If
            Next link

            ' With no off-page links, or with off-page links only, the end point is hidden and
            ' rows 2 and 1 are removed, leaving the original point 0. Only when links come from
            ' both this page and other pages does the end point stay visible; rows 1 and 0 are
            ' then removed, and the original point 2 becomes point 0.
            If collExternalPointers.Count = 0 Then
              swRow.SetCellIntegerValue("Prop.ShowEndPoint", 0)
              visRow.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, 2)
              visRow.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, 1)
            Else
              If intNumExternalPointersInPage = 0 Then
                swRow.SetCellIntegerValue("Prop.ShowEndPoint", 0)
                visRow.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, 2)
                visRow.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, 1)
              Else
                ' Delete export parameter row (must be deleted from bottom up)
                visRow.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, 1)
                visRow.DeleteRow(Visio.VisSectionIndices.visSectionConnectionPts, 0)
              End If
            End If

            ' Each output read from another page gets its own External Pointer List 2 shape
            ' listing those readers. It is tied to the row by a reference code shown on both.
            If collExternalPointers.Count > 0 Then
              ' We need to draw an External Pointer List 
              Dim intExtEntCol As Integer
              ExternalPointerBlockCount += 1
              intExtEntCol = ExternalPointerBlockCount

              ' The helper turns the running counter into the code that appears as "[code]" in the
              ' row's value and in the list's Prop.ReferenceCode. Blocks are dropped only once per
              ' page, so zoom retries do not advance the counter.
              Dim strRefCode As String = SwString.StrNumberAsOneOrTwoLetterIndex(intExtEntCol)
              swRow.SetCellStringValue("Prop.AttributeValue", "[" & strRefCode & "]")

              ' Places the list 0.25 to the right of the block anchor and level with the row, by
              ' adding the row's local PinY to the anchor y computed after resizing.
              Dim dblExtEntPinY As Double = dblPinY + SwVisioShape.GetCellDoubleValue(visRow, "PinY")
              Dim dblExtEntPinX As Double = dblPinX + 0.25

              Dim visExtEnt As Visio.Shape
              ' Dropped on the page itself, not inside the block, so the layout loop can stack,
              ' group and place these shapes on their own.
              visExtEnt = CType(visPage, Visio.IVPage).Drop(mstExternalPointerList2, dblExtEntPinX, dblExtEntPinY)

              Dim sRef As New StringBuilder
              ' The text starts with a "To: " line naming this output, and every reader follows on
              ' its own line, because the builder is never empty once that header is in. Example
              ' line for the page-number formats: "[Pg 7] ", then the reader block's ToString, a
              ' colon and its attribute name.
              sRef.Append("To: " & attr.AttributeFullName(False))
              For Each link As PmGraphLink In collExternalPointers
                If sRef.Length > 0 Then sRef.Append(vbCrLf)
                Select Case block.BlockFormat
                  Case VeltaLiaAsdBlockFormat.Original, VeltaLiaAsdBlockFormat.OldSchool
                    sRef.Append("[" & link.SourceBlock.GraphPageRootBlock.BlockName.Value & "] " & link.SourceBlock.ToString & ":" & link.SourceAttribute.AttributeName.Value)

                  Case VeltaLiaAsdBlockFormat.None, VeltaLiaAsdBlockFormat.Database
                    sRef.Append("[Pg " & link.SourceBlock.GraphPageRootBlock.LayoutPageNumber & "] " & link.SourceBlock.ToString & ":" & link.SourceAttribute.AttributeName.Value)

                End Select
              Next link
              SwVisioShape.SetCellStringValue(visExtEnt, "Prop.ExternalPointerList", sRef.ToString)
              SwVisioShape.SetCellStringValue(visExtEnt, "Prop.AttributeFullName", attr.ParentBlock.BlockTypeAndName & ":" & attr.AttributeName.Value)
              SwVisioShape.SetCellStringValue(visExtEnt, "Prop.ReferenceCode", strRefCode)

              ' resize the character size to make it fit on the block
              Dim dblCharSize As Double
              dblCharSize = SwVisioShape.GetCellDoubleValue(visExtEnt, "Char.Size")
              ' Char.Size is in inches, so each step lowers the font by one point (1/72 in). This
              ' repeats while the shape is taller than 6 and the size is still above 0: from 8/72
              ' it tries 7/72, 6/72 and so on until the height reaches 6 or less.
              Do While SwVisioShape.GetCellDoubleValue(visExtEnt, "Height") > 6 AndAlso dblCharSize > 0
                dblCharSize -= 1 / 72
                SwVisioShape.SetCellDoubleValue(visExtEnt, "Char.Size", dblCharSize)
              Loop

              ' Recorded on the attribute and in ExternalPointerBlocks; LayoutVisioPage reads that
              ' list to stack and group these shapes.
              attr.ExternalPointerListShape = visExtEnt

              ExternalPointerBlocks.Add(visExtEnt)

            End If
          ' Parameters never get a row; they only decide what goes into the block notes. The first
          ' matching rule wins: notes off excludes everything, not minimizing includes everything,
          ' and minimizable attributes are excluded. OSS attributes for which MergeOssParameters
          ' returns True are excluded, and every other parameter is included.
          Case VeltaLiaAsdBlockAttributeType.Parameter
            ' Define whether parameter attribute should be stored in the block notes
            Dim boolAddToBlocks As Boolean = False

            If boolShowBlockNotes = False Then
              boolAddToBlocks = False
            ElseIf boolMinimizeParameters = False Then
              ' If not minizing parameters, put all attributes in notes
              boolAddToBlocks = True
            ElseIf attr.AttributeIsMinimizable = True Then
              ' Minimizable attributes (digits, descriptions, colors, etc.) are not put into the dialog box
              boolAddToBlocks = False
            Else
              ' For OSS blocks, MergeOssParameters may write into asOccsd and asVacsd. When it
              ' returns True, the attribute gets no line of its own, and the arrays are printed
              ' after the loop.
              Select Case block.BlockType.Value
                Case "OSS"
                  ' For OSS blocks, attributes in linked strings are not put into the notes
                  If attr.MergeOssParameters(asOccsd, asVacsd) = True Then
                    boolAddToBlocks = False
                  Else
                    boolAddToBlocks = True
                  End If

                Case Else
                  boolAddToBlocks = True

              End Select
            End If
            If boolAddToBlocks = True Then
              ' Each note line is the Chr(149) character, then NAME=VALUE, then a CRLF.
              sNotes.Append(Chr(149) & attr.AttributeName.Value & "=" & attr.AttributeValue.Value & vbCrLf)
            End If

        End Select
      Next attr

      ' Notes are written only when enabled; otherwise Prop.BlockNotes keeps the master's value.
      ' OSS blocks get two more lines, for example "OCC=A;B;;;;;;" when only the first two of the
      ' eight slots were filled.
      If boolShowBlockNotes = True Then
        Select Case block.BlockType.Value
          Case "OSS"
            ' For oss blocks add the OCCSD and VACSD strings from the list
            sNotes.Append(Chr(149) & "OCC=" & String.Join(";", asOccsd) & vbCrLf)
            sNotes.Append(Chr(149) & "VAC=" & String.Join(";", asVacsd) & vbCrLf)

        End Select

        swBlock.SetCellStringValue("Prop.BlockNotes", sNotes.ToString)
      End If

      ' The caller stores this as block.VisShape. LayoutVisioPage reads heights from it, and
      ' SaveBlockPageLocationToDatabase reads pin positions from it.
      Return visBlock

    End Function

    ''' <summary>
    ''' Drops one Veo Block text shape. Group number 0 gets the heading CURRENT STATUS DATA and an
    ''' empty second heading; any other number gets "VEO GROUP #n" and the group title. The body
    ''' lists attributes as number, description and value separated by tabs, followed by a closing
    ''' line with the view and change levels.
    ''' </summary>
    Public Function DropVeoBlock(visPage As Visio.Page, veoGroup As VeoGroupInfo, dblXPos As Double, dblYPos As Double) As Visio.Shape

      Dim mstGcmBlock As Visio.Master = CType(Me.VisStencil, Visio.IVDocument).Masters.Item("Veo Block")

      Dim visBlock As Visio.Shape = CType(visPage, Visio.IVPage).Drop(mstGcmBlock, dblXPos, dblYPos)
      Dim swBlock As New SwVisioShape(visBlock)


      Dim strHeading1 As String = SwString.IIf(veoGroup.VeoGroupNumber = 0, "CURRENT STATUS DATA", "VEO GROUP #" & veoGroup.VeoGroupNumber)
      swBlock.SetCellStringValue("Prop.Heading1", strHeading1)

      Dim strHeading2 As String = SwString.IIf(veoGroup.VeoGroupNumber = 0, "", veoGroup.Title)
      swBlock.SetCellStringValue("Prop.Heading2", strHeading2)

      Dim sb As New StringBuilder
      For Each attr As VeoGroupAttributeInfo In veoGroup.Attributes
        ' Attributes numbered 0 or below are left out of the listing.
        If attr.AttributeNumber > 0 Then
          sb.Append(attr.AttributeNumber.ToString & "." & vbTab & attr.Description & vbTab & attr.AttributeValue & vbCrLf)
        End If
      Next attr
      ' The levels line is always appended, so a group with no listed attributes still shows it.
      sb.Append(vbTab & "View Level:  " & veoGroup.ViewLevel.ToString & "        Change Level:  " & veoGroup.ChangeLevel.ToString & vbCrLf)

      swBlock.SetCellStringValue("Prop.TextBlock", sb.ToString)

      Dim dblWidth As Double = swBlock.GetCellDoubleValue("Width")
      Dim dblPinY As Double = swBlock.GetCellDoubleValue("PinY") - swBlock.GetCellDoubleValue("Height")
      Dim dblPinX As Double = swBlock.GetCellDoubleValue("PinX") + swBlock.GetCellDoubleValue("Width") / 2

      Return visBlock

    End Function

    ''' <summary>
    ''' IndexPageBlocksPerColumn sets the rows each index column shows, and the column-count
    ''' functions divide by it.
    ''' </summary>
    Public Const IndexPageColumnsPerPage As Integer = 4
    ''' <summary>
    ''' Example: 200 indexed blocks need Ceiling(200 / 90) = 3 columns, holding rows 0–89, 90–179
    ''' and 180–199. The reverse-index column count and row ranges also divide by this constant.
    ''' </summary>
    Public Const IndexPageBlocksPerColumn As Integer = 90
    Public Const RevIndexPageBlocksPerColumn As Integer = 90

    ''' <summary>
    ''' Callers find the text subshape inside the dropped shape by its Prop.PmShapeClass value and
    ''' write the index text there.
    ''' </summary>
    Public Function DropBlockIndexBlock(visPage As Visio.Page, dblXPos As Double, dblYPos As Double) As Visio.Shape

      Dim mstIndexBlock As Visio.Master = CType(Me.VisStencil, Visio.IVDocument).Masters.Item("Block Index Block")

      Return CType(visPage, Visio.IVPage).Drop(mstIndexBlock, dblXPos, dblYPos)

    End Function

    ''' <summary>
    ''' Drops a Connector master, glues its begin point to connection point intConnectionPtA of shpA
    ''' and its end point to intConnectionPtB of shpB, and returns the connector. Gluing moves the
    ''' ends, so the drop position (0, 0) does not matter.
    ''' </summary>
    Public Function ConnectShapes(visPage As Visio.Page, shpA As Visio.Shape, intConnectionPtA As Int16, shpB As Visio.Shape, intConnectionPtB As Int16, boolAdjustForFeedback As Boolean) As Visio.Shape

      ' Either shape being Nothing returns Nothing without drawing anything, and callers may
      ' receive that Nothing.
      If shpA Is Nothing OrElse shpB Is Nothing Then Return Nothing

      Dim shpConnector As Visio.Shape
      shpConnector = CType(visPage, Visio.IVPage).Drop(CType(Me.VisStencil, Visio.IVDocument).Masters.Item("Connector"), 0, 0)
      ' Gluing to the X cell of a connection-point row attaches the connector end to that point.
      CType(shpConnector.CellsU("BeginX"), Visio.IVCell).GlueTo(shpA.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, intConnectionPtA, Visio.VisCellIndices.visX))
      CType(shpConnector.CellsU("EndX"), Visio.IVCell).GlueTo(shpB.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, intConnectionPtB, Visio.VisCellIndices.visX))

      Return shpConnector

    End Function

    ''' <summary>
    ''' Plain connector pass, used when the PmRouter is off or fails with a general error. Each
    ''' input pointing at a block in collPageBlocks is glued from its connection point 0 to point 0
    ''' of the target attribute's row. Outputs and parameters do nothing; each link is drawn from
    ''' its input side. collConnectorsWithFeedback is replaced with a new Collection on every call.
    ''' </summary>
    Public Sub ConnectGcmBlocks(visPage As Visio.Page, collPageBlocks As VeltaLiaAsdBlockList, ByRef collConnectorsWithFeedback As Collection)

      ' Connect all of the GCM blocks to each other.  A collection of connectors
      ' with feedback is returned

      collConnectorsWithFeedback = New Collection
      For Each block As VeltaLiaAsdBlockNode In collPageBlocks
        For Each attr As VeltaLiaAsdBlockAttributeNode In block.Attributes
          Select Case attr.AttributeType.Value

            Case VeltaLiaAsdBlockAttributeType.Input
              Dim strTargetAttr As String = String.Empty

              Dim targetBlock As VeltaLiaAsdBlockNode
              ' Resolved only among this page's blocks, so pointers to other pages draw nothing
              ' here. strTargetAttr is read afterwards as the target's attribute key, so this call
              ' is expected to fill it.
              targetBlock = attr.ValueAsPointedToBlock(collPageBlocks, strTargetAttr)
              If targetBlock Is Nothing = False Then
                Dim inputAttribute, targetAttribute As Visio.Shape
                inputAttribute = attr.VisShape

                Dim targetAttr As VeltaLiaAsdBlockAttributeNode
                targetAttr = targetBlock.Attributes.Item(strTargetAttr)
                If targetAttr Is Nothing = False Then
                  targetAttribute = targetAttr.VisShape

                  ' Connect the two attribute points
                  Dim nSourceOrder, nDestOrder As Integer
                  ' Negating both distances and testing source ≤ destination flags feedback
                  ' whenever this block's GraphPageRootDistance is at least the target's. Example:
                  ' distance 3 pointing at distance 2 gives −3 ≤ −2, which is feedback; distance 2
                  ' pointing at 3 gives −2 ≤ −3, which is not; equal distances count as feedback.
                  nSourceOrder = 0 - block.GraphPageRootDistance
                  nDestOrder = 0 - targetBlock.GraphPageRootDistance
                  Dim boolFeedback As Boolean
                  boolFeedback = nSourceOrder <= nDestOrder
                  Dim connector As Visio.Shape
                  connector = Me.ConnectShapes(visPage, inputAttribute, 0, targetAttribute, 0, boolFeedback)
                  If boolFeedback Then collConnectorsWithFeedback.Add(connector)

                Else
                  ' Indicate there is no target attribute (input has no actual connection)
                  SwVisioShape.SetCellIntegerValue(inputAttribute, "LinePattern", 2)
                  ' Same line pattern 2 and color 2 that DropGcmBlock uses for unresolved
                  ' pointers.
                  SwVisioShape.SetCellIntegerValue(inputAttribute, "LineColor", 2)
                End If
              End If

            Case VeltaLiaAsdBlockAttributeType.Output
            Case VeltaLiaAsdBlockAttributeType.Parameter
          End Select
        Next attr
      Next block

    End Sub

    ''' <summary>
    ''' Builds one logical page. It creates the layout table and the Visio page with its title
    ''' block, drops every block, then loops: position columns, stack external pointer lists into
    ''' the last column, push entries that run below y = 1 into neighbouring columns, merge sparse
    ''' columns, split wide layouts into lettered sub-pages, and route connectors. Too many columns,
    ''' or a routing failure caused by undersized blocks, raises the zoom by 0.1 and rebuilds the
    ''' table for another pass. After the loop, entries are moved into place, rulers are drawn and
    ''' positions are saved; problems come back as messages, and an error string is also shown in a
    ''' message box.
    ''' </summary>
    Public Function LayoutVisioPage(params As LayoutVisioPageParameters) As SwMessageCollection

      Dim strError As String = String.Empty
      Dim collMessages As New SwMessageCollection
      Dim dtStart As DateTime = Now

      ' Set the External Pointer Block Count and start up the list of external pointer blocks
      Me.ExternalPointerBlockCount = 0
      ' Resetting both fields per page restarts the reference codes and keeps only this page's
      ' lists in the collection.
      Me.ExternalPointerBlocks = New List(Of Visio.Shape)

      Dim dblPageZoom As Double
      Dim titleBlockShape As SwVisioShape

      ' Grouped external pointer blocks of the previous layout pass
      Dim collExternalPointerBlocks As New List(Of Visio.Shape)

      ' Create a layout table for the blocks that we want to place on this page
      Dim tblLayout As PmAsdBlockLayoutTable
      ' The table is built from the PageBlocks and PageRootBlock entries in
      ' PageIndexStart..PageIndexEnd. Any text that comes back in strError ends the method before
      ' a page is created.
      tblLayout = PmAsdBlockLayoutTable.CreateGcmBlockLayoutTable(params.PageBlocks, params.PageRootBlock, params.PageIndexStart, params.PageIndexEnd, strError)
      If strError <> String.Empty Then
        collMessages.Add(New SwMessage("** Layout Table Error: " & strError, SwMessageType.LoopTerminationError, 0), 1)
        GoTo LayoutVisioPageExit
      End If

      Dim intNumOfCol As Integer
      ' The first column count sets the starting zoom. It is also the floor a zoom retry must
      ' exceed: a retry happens only while the current column count is above both
      ' params.MaximumColumns and this number.
      intNumOfCol = tblLayout.ColumnCount

      If params.WarningLevel >= 2 Then
        collMessages.Add(New SwMessage("Creating Page " & params.PageName & " (Page " & params.PageNumber.ToString & " of " & params.PageCount.ToString & ")", SwMessageType.Info, 0))
      End If

      ' Create the Visio Page
      Dim visPage As Visio.Page
      visPage = Me.CreateNewPage(params.PageName)
      params.VisioPage = visPage

      Dim visIVApplication As Visio.IVApplication = CType(CType(visPage, Visio.IVPage).Application, Visio.IVApplication)
      ' Visio is made visible here while the page is being built.
      visIVApplication.Visible = True

      ' If a lot of columns, increase the zoom level
      If intNumOfCol >= 8 Then
        ' Starting zoom by column count: 8 or more gives 1.5, 7 gives 1.4, 6 gives 1.2, and fewer
        ' gives 1. A table that starts at 1.5 cannot be retried at a larger zoom.
        dblPageZoom = 1.5
      ElseIf intNumOfCol = 7 Then
        dblPageZoom = 1.4
      ElseIf intNumOfCol = 6 Then
        dblPageZoom = 1.2
      Else
        dblPageZoom = 1
      End If

      ' Uses PmVisioPageParameters.SetPageZoom, not this class's SetPageZoom.
      PmVisioPageParameters.SetPageZoom(dblPageZoom, visPage)

      ' Add title block
      If params.TitleBlockSystemName = String.Empty Then params.TitleBlockSystemName = params.PageSystemName
      ' An empty TitleBlockSystemName is replaced with PageSystemName in params itself, so the
      ' caller sees the filled value afterwards.
      titleBlockShape = Me.DropTitleBlock(visPage, params.TitleBlockSystemName, True)
      titleBlockShape.SetCellStringValue("Prop.B9", params.TitleBlockJobNumber)
      titleBlockShape.SetCellStringValue("Prop.B3", params.TitleBlockFileName)
      ' B1 holds the page number and gets an "(a)" suffix later if the layout is split into
      ' sub-pages.
      titleBlockShape.SetCellStringValue("Prop.B1", params.PageNumber.ToString)
      titleBlockShape.SetCellStringValue("Prop.B2", params.PageCount.ToString)

      params.VisioPageID = visPage.ID
      ' The title block was the first shape dropped on the fresh page, so the one-based
      ' Shapes.Item(1) is taken as its ID.
      If CType(visPage, Visio.IVPage).Shapes.Count > 0 Then params.TBShapeID = CType(CType(visPage, Visio.IVPage).Shapes, Visio.IVShapes).Item(1).ID

      If Not params.StatusTextBox Is Nothing Then
        params.StatusTextBox.Text = "Creating Blocks..."
        ' DoEvents lets the form repaint the status text while this thread is busy with Visio
        ' calls; every status update below follows the same pattern.
        Application.DoEvents()
      End If

      ' Put all the blocks out on the page in a temporary position.  The blocks will
      ' be moved/resized later

      Dim collPageBlocks As VeltaLiaAsdBlockList = params.PageBlocksCombined
      ' Both lists are built once here. DropGcmBlock uses the page roots to decide which pointer
      ' targets count as on-page, and SaveBlockPageLocationToDatabase builds its own copy of the
      ' block list from params.
      Dim collPageRootBlocks As VeltaLiaAsdBlockList = params.PageRootBlocksCombined

      ' Stays empty unless the layout is split; several later steps treat an empty list as a
      ' single-page layout.
      Dim collSubPages As New List(Of LayoutVisioPageSubPage)

      ' With no blocks, the layout loop is skipped entirely, but rulers are still drawn and the
      ' database step still runs.
      If collPageBlocks.Count > 0 Then
        ' First create a shape for each block on the page.  Then, they will be
        ' resized and moved to their final position

        If Not params.StatusProgressBar Is Nothing Then
          params.StatusProgressBar.Value = 0
          params.StatusProgressBar.Maximum = collPageBlocks.Count
        End If
        If params.WarningLevel >= 2 Then collMessages.AddMessage("Creating Blocks on Page", SwMessageType.Info, 1, 0)
        For Each block As VeltaLiaAsdBlockNode In collPageBlocks
          If Not params.StatusProgressBar Is Nothing Then
            params.StatusProgressBar.Value += 1
            Application.DoEvents()
          End If
          ' Every block is first dropped at (5, 5) and only moved later. These calls also fill
          ' ExternalPointerBlocks before the loop starts.
          block.VisShape = Me.DropGcmBlock(visPage, block, params.AllBlocks, collPageRootBlocks, 5, 5, params.ShowBlockNotes, params.MinimizeParameters)
        Next block

        ' If shifting ever makes the table wider than this, the layout stops with an error message
        ' instead of spreading further.
        Const intMaxColumns As Integer = 50

        Dim boolLayoutComplete As Boolean = False
        ' Only the zoom-retry path leaves boolLayoutComplete False; every other way through the
        ' body sets it and jumps to NextLayoutAttempt.
        Do Until boolLayoutComplete

          If Not params.StatusTextBox Is Nothing Then
            params.StatusTextBox.Text = "Creating Layout..."
            Application.DoEvents()
          End If

          ' Wrapper groups made in the previous pass are broken up so their member lists can be
          ' regrouped; on the first pass this list is empty. Lists that formed a group of one were
          ' never wrapped, so they are not in it.
          For Each shp As Visio.Shape In collExternalPointerBlocks
            shp.Ungroup()
          Next shp

          Dim dblResizeColumnWidth As Double
          ' Column width is the usable page width shared by the table's columns plus any reserved
          ' right-hand slots. Example: usable width 15 with 5 columns and 1 reserved slot gives
          ' 2.5.
          dblResizeColumnWidth = PmVisioPageParameters.PageWidthUsable() / (tblLayout.ColumnCount + params.ReserveRightColumnCount)

          If params.WarningLevel >= 2 Then collMessages.AddMessage("Relocating Blocks", SwMessageType.Info, 1, 0)

          For intColNum As Integer = tblLayout.ColumnMin To tblLayout.ColumnMax

            ' Place the column at the center of the column width
            Dim dblColumnCenterX As Double
            ' A 1-unit left margin plus half a column centres each column in its slot, counting
            ' from ColumnMin, which can be negative. Example: ColumnMin −1 and width 2.5 give
            ' column 0 a centre of 1 + 2.5 × 1.5 = 4.75.
            dblColumnCenterX = 1 + dblResizeColumnWidth * ((intColNum - tblLayout.ColumnMin) + 0.5)

            tblLayout.GetColumn(intColNum).XPos = dblColumnCenterX

            ' We know Pin X is correct because it's the center of the column; now just
            ' position vertically

            ' By not subtracting off the block height, we place the bottom of the FIRST/LAST entry in the col block at y=1.
            ' This allows us to maximize page area.
            Dim dblNextEntryPinY As Double = PmVisioPageParameters.PinYTop()

            ' Entries are stacked downward from PinYTop; each next pin Y drops by the entry's
            ' Prop.TotalHeight plus BlockVerticalSpacing. Example: a top of 10, total height 0.9
            ' and spacing 0.1 put the second entry's pin Y at 9.
            For intRowNum As Integer = tblLayout.RowMin(intColNum) To tblLayout.RowMax(intColNum)

              Dim layoutEntry As PmAsdBlockLayoutEntry
              layoutEntry = tblLayout.Item(intColNum, intRowNum)

              Dim blockX As VeltaLiaAsdBlockNode = layoutEntry.Block

              If blockX Is Nothing Then Stop

              layoutEntry.SetPinX(dblColumnCenterX)
              layoutEntry.SetPinY(dblNextEntryPinY)

              Dim dblOldHeight As Double
              ' Height is read once, before the loop, so the loop below can wait for
              ' Prop.TotalHeight to differ from it.
              dblOldHeight = SwVisioShape.GetCellDoubleValue(blockX.VisShape, "Height")

              ' Coincidently, The NewHeight is not actually the new height of the shape - it's the total height requ(with margins)
              ' Don't set Height = NewHeight

              ' Repeat until the block has the right size and position
              Dim NewHeight As Double

              ' Re-reads Prop.TotalHeight and repeats while it still equals the Height read above.
              ' The value it ends with sets the vertical step to the next entry.
              Do

                NewHeight = SwVisioShape.GetCellDoubleValue(blockX.VisShape, "Prop.TotalHeight")

              Loop While dblOldHeight = NewHeight

              ' Set the pin Y location of the next entry
              dblNextEntryPinY -= NewHeight + PmVisioPageParameters.BlockVerticalSpacing

            Next intRowNum

          Next intColNum

          If Not params.StatusTextBox Is Nothing Then
            params.StatusTextBox.Text = "Optimizing Page..."
            Application.DoEvents()
          End If

          ' Add the external pointer blocks
          Dim collExternEndPointBlocks As New Collection
          ' External pointer lists are stacked from y = 10 downward in groups about 9 high at
          ' most. Each group of several lists is grouped into one wrapper shape, and each wrapper
          ' or lone list is inserted into the rightmost column of the layout table.
          If Me.ExternalPointerBlocks.Count > 0 Then
            If Not params.StatusTextBox Is Nothing Then
              params.StatusTextBox.Text = "Creating External Pointer Blocks..."
              Application.DoEvents()
            End If

            collExternalPointerBlocks = New List(Of Visio.Shape)

            Dim dblWrapperHeight As Double = 0

            Dim collPointerListWrapper2Groups As New List(Of List(Of Visio.Shape))
            Dim collPointerListWrapper2Group As New List(Of Visio.Shape)

            Dim dblWrapperGroupPinY As Double = 10
            Dim dblWrapperGroupPinX As Double = 1
            For Each shpPointerListWrapper2Group As Visio.Shape In Me.ExternalPointerBlocks

              Dim swWrapperGroup As New SwVisioShape(shpPointerListWrapper2Group)
              swWrapperGroup.PinX = dblWrapperGroupPinX + swWrapperGroup.Width / 2
              swWrapperGroup.PinY = dblWrapperGroupPinY

              ' A new group starts when this shape would push the running height past 9; each
              ' shape counts its height plus a 0.04 gap. Example: heights 4, 4 and 2 give 4.04 and
              ' then 8.08, and 8.08 + 2 > 9 starts a second group for the third. A first shape
              ' taller than 9 pushes the still-empty group, which is why empty groups are skipped
              ' below.
              If dblWrapperHeight + swWrapperGroup.Height > (9) Then
                collPointerListWrapper2Groups.Add(collPointerListWrapper2Group)
                dblWrapperHeight = 0
                collPointerListWrapper2Group = New List(Of Visio.Shape)
              End If

              collPointerListWrapper2Group.Add(shpPointerListWrapper2Group)
              dblWrapperHeight += swWrapperGroup.Height + 0.04      ' Don't allow more than, total of 90% of the page

              ' The running pin Y is not reset between groups. These positions are provisional,
              ' because the wrappers are finally placed through the layout table.
              dblWrapperGroupPinY -= swWrapperGroup.Height + 0.04

            Next shpPointerListWrapper2Group

            ' The group being filled when the loop ends is added here, even if it is empty.
            collPointerListWrapper2Groups.Add(collPointerListWrapper2Group)

            For Each listPointerShape As List(Of Visio.Shape) In collPointerListWrapper2Groups

              Dim shpWrapperGroup As Visio.Shape

              ' Create a sort of quick lassoselection between the pointer shape to group into wrapper2 shapes
              If listPointerShape.Count = 0 Then
              Else
                ' A group of one is used as it is, without a wrapper, so it is not added to
                ' collExternalPointerBlocks and is not ungrouped in the next pass.
                If listPointerShape.Count = 1 Then
                  shpWrapperGroup = listPointerShape(0)

                Else
                  Dim window As Visio.Window
                  ' The wrapper is made by selecting the group's shapes in the application's
                  ' active window and grouping that selection, so that window must be showing
                  ' visPage.
                  window = CType(CType(visPage, Visio.IVPage).Application, Visio.IVApplication).ActiveWindow
                  CType(window, Visio.IVWindow).DeselectAll()
                  For Each shpSelect As Visio.Shape In listPointerShape
                    CType(window, Visio.IVWindow).Select(shpSelect, Visio.VisSelectArgs.visSelect)
                  Next shpSelect

                  shpWrapperGroup = CType(CType(window, Visio.IVWindow).Selection, Visio.IVSelection).Group()


                  collExternalPointerBlocks.Add(shpWrapperGroup)

                  Dim swExtPtrBlkWrapper As New SwVisioShape(shpWrapperGroup)
                  ' LocPinY = Height puts the local pin on the top edge, so setting PinY places
                  ' the wrapper's top. Prop.ShapeTop and Prop.ShapeHeight follow PinY and Height
                  ' through formulas, and Prop.PmShapeClass tags the shape as a pointer-list
                  ' wrapper.
                  swExtPtrBlkWrapper.SetCellFormula("LocPinY", "Height * 1")
                  swExtPtrBlkWrapper.SetCellFormula("Prop.ShapeTop", "PinY")
                  swExtPtrBlkWrapper.SetCellFormula("Prop.ShapeHeight", "Height")
                  swExtPtrBlkWrapper.SetCellStringValue("Prop.PmShapeClass", "Pm.Shape.ExternalPointList2.WrapperGroup")

                End If

                ' Each wrapper or lone list becomes a layout entry at row 0 of the current
                ' rightmost column. From here on, the column shifts and merges below move it like
                ' a block.
                Dim wrapperEntry As PmAsdBlockLayoutEntry = tblLayout.InsertInColumn(shpWrapperGroup, tblLayout.ColumnMax, 0, Nothing)

                collExternEndPointBlocks.Add(wrapperEntry)
              End If

            Next listPointerShape

          End If


          ' Now make sure all columns will poke below the bottom of the page
          Dim intColumnToShift As Integer = 0
          ' Overflow pass for column 0 and the columns to its right. For each column whose bottom
          ' lies below y = 1, entries are moved into the next column until the moved heights cover
          ' the overflow. ColumnMax is re-read on each turn, so overflow pushed into a new column
          ' is handled in the same pass.
          Do While intColumnToShift <= tblLayout.ColumnMax
            ' This guard ends the whole layout: boolLayoutComplete is set and control jumps to the
            ' end of the loop body, after which entries are still moved into place.
            If tblLayout.ColumnCount > intMaxColumns Then
              ' Page cannot be created (usually caused by a repeating connection loops)
              collMessages.AddMessage("The system was unable to create the layout.  Please contact Aldenor Technologies.", SwMessageType.LoopTerminationError, 0, 0)
              boolLayoutComplete = True
              GoTo NextLayoutAttempt
            End If

            Dim currentColumn As PmAsdBlockLayoutColumn
            currentColumn = tblLayout.GetColumn(intColumnToShift)
            ' A positive value is how far the column reaches below y = 1; for example, a Bottom of
            ' −0.5 gives 1.5.
            Dim dblColumnEmptyBottomY As Double = 1 - currentColumn.Bottom

            ' Last column should sort vertically by their local Y position
            If dblColumnEmptyBottomY > 0 Then
              If params.WarningLevel >= 3 Then collMessages.Add(New SwMessage("Need to adjust column " & intColumnToShift & " (bottom = " & SwDouble.Format(currentColumn.Bottom, "#.000", False) & ")", SwMessageType.Info, 0), 1)
              Dim collColLayoutEntries As New PmAsdBlockLayoutEntryList

              ' Add all entries except new block to the new collection
              For Each layoutEntry As PmAsdBlockLayoutEntry In currentColumn.Entries
                collColLayoutEntries.Add(layoutEntry)
              Next layoutEntry
              ' We're moving the block to the right column, so sort based on Y position in the right column. No need to sort based on X position within left column
              collColLayoutEntries.Sort(New PmAsdBlockLayoutEntryMoveRightComparer)

              ' Entries are taken in comparer order, and their heights plus spacing are summed;
              ' the number to move is the index where the sum first reaches the overflow, plus
              ' one. Example: overflow 1.5 with entries 0.9 and 0.8 and spacing 0.1 gives sums of
              ' 1.0 and then 1.9, so two entries move.
              Dim intFirstEntryToMove As Integer
              Dim dblStackedHeight As Double = 0
              For intEntry As Integer = 0 To collColLayoutEntries.Count - 1
                Dim layoutEntry As PmAsdBlockLayoutEntry
                layoutEntry = collColLayoutEntries.Item(intEntry)
                dblStackedHeight += layoutEntry.ShapeHeight + PmVisioPageParameters.BlockVerticalSpacing
                If dblStackedHeight >= dblColumnEmptyBottomY Then
                  intFirstEntryToMove = intEntry + 1
                  Exit For
                End If
              Next intEntry
              If params.WarningLevel >= 3 Then collMessages.Add(New SwMessage("Need to move " & intFirstEntryToMove.ToString & " blocks to the right", SwMessageType.Info, 0), 2)
              For intEntry As Integer = 0 To intFirstEntryToMove - 1

                Dim layoutEntry As PmAsdBlockLayoutEntry
                layoutEntry = collColLayoutEntries.Item(intEntry)

                If params.WarningLevel >= 3 Then collMessages.Add(New SwMessage("Moving #" & (intEntry + 1).ToString & " (" & layoutEntry.ToString & ") from col " & intColumnToShift & " to " & (intColumnToShift + 1).ToString, SwMessageType.Info, 0), 3)
                tblLayout.MoveEntry(layoutEntry, intColumnToShift, intColumnToShift + 1)
              Next intEntry
            End If
            intColumnToShift += 1
          Loop

          ' Now make sure no columns will allow blocks to be moved to the left

          intColumnToShift = -1
          ' Mirror pass for negative columns, from −1 leftward: overflow there moves one column
          ' further left. ColumnMin is re-read on each turn, so new columns on the left are
          ' handled too.
          Do While intColumnToShift >= tblLayout.ColumnMin

            Dim currentColumn As PmAsdBlockLayoutColumn
            currentColumn = tblLayout.GetColumn(intColumnToShift)
            Dim dblColumnEmptyBottomY As Double = 1 - currentColumn.Bottom

            ' Last column should sort vertically by their local Y position
            If dblColumnEmptyBottomY > 0 Then
              If params.WarningLevel >= 3 Then collMessages.Add(New SwMessage("Need to adjust column " & intColumnToShift & " (bottom = " & SwDouble.Format(currentColumn.Bottom, "#.000", False) & ")", SwMessageType.Info, 0), 1)
              Dim collColLayoutEntries As New PmAsdBlockLayoutEntryList

              ' Add all entries except new block to the new collection
              For Each layoutEntry As PmAsdBlockLayoutEntry In currentColumn.Entries
                collColLayoutEntries.Add(layoutEntry)
              Next layoutEntry
              ' We're moving the block to the left column, so sort based on Y position
              collColLayoutEntries.Sort(New PmAsdBlockLayoutEntryMoveLeftComparer)

              ' Same count rule as the rightward pass, but the entries are ordered by the
              ' move-left comparer.
              Dim intFirstEntryToMove As Integer
              Dim dblStackedHeight As Double = 0
              For intEntry As Integer = 0 To collColLayoutEntries.Count - 1
                Dim layoutEntry As PmAsdBlockLayoutEntry
                layoutEntry = collColLayoutEntries.Item(intEntry)
                dblStackedHeight += layoutEntry.ShapeHeight + PmVisioPageParameters.BlockVerticalSpacing
                If dblStackedHeight >= dblColumnEmptyBottomY Then
                  intFirstEntryToMove = intEntry + 1
                  Exit For
                End If
              Next intEntry
              If params.WarningLevel >= 3 Then collMessages.Add(New SwMessage("Need to move " & intFirstEntryToMove.ToString & " blocks to the left", SwMessageType.Info, 0), 2)
              For intEntry As Integer = 0 To intFirstEntryToMove - 1

                Dim layoutEntry As PmAsdBlockLayoutEntry
                layoutEntry = collColLayoutEntries.Item(intEntry)

                If params.WarningLevel >= 3 Then collMessages.Add(New SwMessage("Moving #" & (intEntry + 1).ToString & " (" & layoutEntry.ToString & ") from col " & intColumnToShift & " to " & (intColumnToShift - 1).ToString, SwMessageType.Info, 0), 3)
                tblLayout.MoveEntry(layoutEntry, intColumnToShift, intColumnToShift - 1)
              Next intEntry
            End If
            intColumnToShift -= 1
          Loop


          ' Page might still be too long; if so, increase the zoom and try again
          If tblLayout.ColumnCount > params.MaximumColumns AndAlso tblLayout.ColumnCount > intNumOfCol AndAlso dblPageZoom < 1.5 Then GoTo IncreaseZoomAndTryAgain

          ' Merging runs only when more than 8 columns remain after shifting. The left-to-right
          ' pass merges columns n and n + 1 when the height column n + 1 occupies (PinYTop −
          ' Bottom) is less than the room between column n's bottom and y = 1. Example: a left
          ' bottom of 6 leaves 5, and a right column from 10 down to 8 occupies 2, so they merge.
          ' After a merge, the same index is checked again, so several columns can be absorbed.
          If tblLayout.ColumnCount > 8 Then
            ' More than eight columns; if two adjacent columns' height is less than 1.0, join them
            If Not params.StatusTextBox Is Nothing Then
              params.StatusTextBox.Text = "Merging Columns..."
              Application.DoEvents()
            End If
            If params.WarningLevel >= 2 Then collMessages.AddMessage("Merging Back Columns", SwMessageType.Info, 1, 0)

            Dim intColNumLeft As Integer = 0
            Do While intColNumLeft < tblLayout.ColumnMax

              Dim columnLeft As PmAsdBlockLayoutColumn
              columnLeft = tblLayout.GetColumn(intColNumLeft)
              Dim columnRight As PmAsdBlockLayoutColumn
              columnRight = tblLayout.GetColumn(intColNumLeft + 1)
              ' A missing neighbour ends the pass.
              If columnLeft Is Nothing OrElse columnRight Is Nothing Then Exit Do

              ' Space left at bottom of both pages
              Dim dblColumnsMergedBottom As Double
              dblColumnsMergedBottom = columnLeft.Bottom - 1

              ' Space left at top of the column to the right
              Dim dblColumnSpaceRight As Double
              dblColumnSpaceRight = PmVisioPageParameters.PinYTop() - columnRight.Bottom

              If dblColumnSpaceRight < dblColumnsMergedBottom Then
                If params.WarningLevel >= 4 Then
                  System.Diagnostics.Debug.WriteLine("Merging (moving right) " & (intColNumLeft + 1) & " into " & intColNumLeft)
                End If

                tblLayout.MergeColumns(intColNumLeft, intColNumLeft + 1)

                If params.WarningLevel >= 4 Then System.Diagnostics.Debug.WriteLine(tblLayout.ToString(20))
              Else
                intColNumLeft += 1
              End If
            Loop

            ' The second pass works leftward from column 0 through the negative columns. It merges
            ' columns n and n − 1 when the height column n − 1 occupies is less than the room
            ' under column n's bottom above y = 1. The index moves only when no merge happened.
            Dim intColNumRight As Integer = 0
            Do While intColNumRight > tblLayout.ColumnMin

              Dim columnRight As PmAsdBlockLayoutColumn
              columnRight = tblLayout.GetColumn(intColNumRight)
              Dim columnLeft As PmAsdBlockLayoutColumn
              columnLeft = tblLayout.GetColumn(intColNumRight - 1)
              If columnLeft Is Nothing OrElse columnRight Is Nothing Then Exit Do

              ' Space left at bottom of both pages
              Dim dblColumnsMergedBottom As Double
              dblColumnsMergedBottom = columnRight.Bottom - 1

              ' Space left at top of the column to the left
              Dim dblColumnSpaceLeft As Double
              dblColumnSpaceLeft = PmVisioPageParameters.PinYTop() - columnLeft.Bottom

              If dblColumnSpaceLeft < dblColumnsMergedBottom Then
                If params.WarningLevel >= 4 Then System.Diagnostics.Debug.WriteLine("Merged (moving left) " & (intColNumRight - 1) & " into " & intColNumRight)
                tblLayout.MergeColumns(intColNumRight, intColNumRight - 1)

                If params.WarningLevel >= 4 Then System.Diagnostics.Debug.WriteLine(tblLayout.ToString(20))
              Else
                intColNumRight -= 1
              End If
            Loop
          End If

          ' Sub-pages are rebuilt on every pass. The zoom retries all happen before a split, so no
          ' earlier split is carried over.
          collSubPages = New List(Of LayoutVisioPageSubPage)

          ' Create new pages if the page is too wide
          If tblLayout.ColumnCount > 6 Then

            ' More than 6 columns splits the layout. The existing page and its title block become
            ' sub-page (a), and later sub-pages get new pages named with (b), (c) and so on.
            titleBlockShape.SetCellStringValue("Prop.B1", params.PageNumber.ToString & "(a)")
            CType(visPage, Visio.IVPage).Name = CType(visPage, Visio.IVPage).Name & "(a)"

            ' Example: 14 columns give Ceiling(14 / 6) = 3 sub-pages and Ceiling(14 / 3) = 5
            ' columns each. The sub-pages hold ColumnMin to ColumnMin + 4, the next 5 columns, and
            ' the last 4, with the final range clipped to ColumnMax.
            Dim intNumSubPages As Integer = CInt(Math.Ceiling(tblLayout.ColumnCount / 6))

            Dim intColsPerSubPage As Integer = CInt(Math.Ceiling(tblLayout.ColumnCount / intNumSubPages))
            If params.WarningLevel >= 2 Then collMessages.AddMessage("Dividing Page into " & intNumSubPages.ToString & " sub-pages", SwMessageType.Info, 1, 0)

            Dim intColumnNumber As Integer

            Dim subPage As LayoutVisioPageSubPage
            subPage = New LayoutVisioPageSubPage
            subPage.VisioPage = visPage
            subPage.LayoutColumnLeft = tblLayout.ColumnMin
            subPage.LayoutColumnRight = subPage.LayoutColumnLeft + intColsPerSubPage - 1
            subPage.SubPageNumber = 1
            subPage.TitleBlockShape = titleBlockShape
            collSubPages.Add(subPage)

            intColumnNumber = subPage.LayoutColumnRight + 1

            For intSubPageNumber As Integer = 2 To intNumSubPages

              subPage = New LayoutVisioPageSubPage
              subPage.SubPageNumber = intSubPageNumber
              ' Chr(96 + n) gives the letter for sub-page n, b for 2 and c for 3, matching the
              ' "(a)" given to the first page. Each new page gets the same zoom, its own title
              ' block, and the same job, file, number and count fields.
              subPage.VisioPage = Me.CreateNewPage(params.PageName & "(" & Chr(96 + intSubPageNumber) & ")")
              PmVisioPageParameters.SetPageZoom(dblPageZoom, subPage.VisioPage)

              Dim subPageTitleBlockShape As SwVisioShape
              subPageTitleBlockShape = Me.DropTitleBlock(subPage.VisioPage, params.PageSystemName, True)
              subPageTitleBlockShape.SetCellStringValue("Prop.B9", params.TitleBlockJobNumber)
              subPageTitleBlockShape.SetCellStringValue("Prop.B3", params.TitleBlockFileName)
              subPageTitleBlockShape.SetCellStringValue("Prop.B1", params.PageNumber.ToString & "(" & Chr(96 + intSubPageNumber) & ")")
              subPageTitleBlockShape.SetCellStringValue("Prop.B2", params.PageCount.ToString)

              subPage.TitleBlockShape = subPageTitleBlockShape

              subPage.LayoutColumnLeft = intColumnNumber
              subPage.LayoutColumnRight = Math.Min(intColumnNumber + intColsPerSubPage - 1, tblLayout.ColumnMax)
              collSubPages.Add(subPage)

              intColumnNumber = subPage.LayoutColumnRight + 1
            Next intSubPageNumber

            ' Figure out the column left and column right for each column, set the local X pin for each column
            For Each subPage In collSubPages

              ' Column width here is the usable width divided among this sub-page's own columns
              ' only, with no reserved right-hand slots.
              dblResizeColumnWidth = PmVisioPageParameters.PageWidthUsable() / (subPage.ColumnCount)

              For intColNum As Integer = subPage.LayoutColumnLeft To subPage.LayoutColumnRight

                Dim tblColumn As PmAsdBlockLayoutColumn = tblLayout.GetColumn(intColNum)
                tblColumn.SubPage = subPage
                ' Columns of sub-page 2 onward are moved to their own Visio page. X positions then
                ' restart at 1 plus half a column on each sub-page.
                If subPage.SubPageNumber > 1 Then tblColumn.MoveToSubPage(subPage.VisioPage)
                ' Place the column at the center of the column width
                tblColumn.XPos = 1 + dblResizeColumnWidth * ((intColNum - subPage.LayoutColumnLeft) + 0.5)
              Next intColNum
            Next subPage

          End If

          ' Space the blocks within each column out so that that are just touching
          tblLayout.RespaceVertically()

          If params.WarningLevel >= 3 Then collMessages.AddMessage("Column Range: " & tblLayout.ColumnMin.ToString & " to " & tblLayout.ColumnMax.ToString, SwMessageType.Info, 1, 0)

          ' On an unsplit page, X centres are recomputed, because shifts and merges may have
          ' changed the column count since the first placement.
          If collSubPages.Count = 0 Then

            ' Reset pin X for each columnm
            dblResizeColumnWidth = PmVisioPageParameters.PageWidthUsable() / (tblLayout.ColumnCount + params.ReserveRightColumnCount)

            For intColNum As Integer = tblLayout.ColumnMin To tblLayout.ColumnMax

              ' Center the column over the resized column
              tblLayout.GetColumn(intColNum).XPos = 1 + dblResizeColumnWidth * ((intColNum - tblLayout.ColumnMin) + 0.5)

            Next intColNum
          End If


          ' Now add the connectors
          ' Create a router object using the layout table that has just been made
          If params.ShowConnectors = True Then
            If Not params.StatusTextBox Is Nothing Then
              params.StatusTextBox.Text = "Adding Routing Lines..."
              Application.DoEvents()
            End If

            Dim collConnectorsWithFeedback As Collection = Nothing

            ' The PmRouter path is on by default. The router gets the page, the blocks, the
            ' finished table, the zoom and the stencil.
            If params.RouterUsePmRouter = True Then

              Dim router As New PmRouterParameters(visPage, collPageBlocks, tblLayout, dblPageZoom, Me.VisStencil)
              router.ColorStreetsAndAvenues = params.RouterColorStreetsAndAvenues
              router.ReserveRightColumnCount = params.ReserveRightColumnCount

              ' Store a block's layout's pin Y value – used to sort connector pin Y's.
              tblLayout.StoreRouterYPos()

              If collSubPages.Count = 0 Then

                ' On an unsplit page, a failure because a block came out too short or too narrow
                ' triggers a zoom retry while the zoom is below 1.5; at 1.5, that failure leaves
                ' the page without connectors. Any other failure falls back to ConnectGcmBlocks.
                If PmRouter.ConnectPmBlocks(router) = False Then
                  Select Case router.FailureCode
                    Case PmRouterFailureCode.BlockHeightBelowMinimum, PmRouterFailureCode.BlockWidthBelowMinimum
                      ' Try again with a larger font
                      If dblPageZoom < 1.5 Then GoTo IncreaseZoomAndTryAgain
                    Case Else
                      ConnectGcmBlocks(visPage, collPageBlocks, collConnectorsWithFeedback)
                  End Select
                End If

              Else

                ' Each sub-page is routed on its own page with the same router object. The first
                ' failure adds one warning and skips routing for the remaining sub-pages, with no
                ' fallback.
                For Each subpage As LayoutVisioPageSubPage In collSubPages
                  router.SubPage = subpage
                  router.VisioPage = subpage.VisioPage
                  If params.WarningLevel >= 2 Then collMessages.AddMessage("Routing Sub-Page #" & subpage.SubPageNumber.ToString, SwMessageType.Info, 1, 0)
                  If Not params.StatusTextBox Is Nothing Then
                    params.StatusTextBox.Text = "Routing Sub-Page #" & subpage.SubPageNumber.ToString
                    Application.DoEvents()
                  End If
                  PmRouter.ConnectPmBlocks(router)

                  If router.FailureCode <> PmRouterFailureCode.Success Then
                    collMessages.AddMessage("The routing lines on Page # " & params.PageNumber & " (" & params.PageName & " ) would be too complex to be useful and were not drawn.  You can use the Reverse Block Index to help trace the logic.", SwMessageType.Warning, 1, 0)
                    Exit For
                  End If
                Next subpage
              End If
            Else
              ' Without the PmRouter, the plain glued connectors are drawn for all blocks in one
              ' call.
              ConnectGcmBlocks(visPage, collPageBlocks, collConnectorsWithFeedback)
            End If
          End If

          boolLayoutComplete = True
          GoTo NextLayoutAttempt

' Reached from the column-count check after shifting and from the routing failure above. The zoom
' goes up by 0.1 and the table is rebuilt from the same block lists, reusing the block shapes and
' external pointer lists already dropped. Both jumps require a zoom below 1.5, which bounds the
' number of retries.
IncreaseZoomAndTryAgain:
          ' The page is too wide or the routing failed because the texts were too small.
          ' Increase the zoom and recreate the layout table so that the texts become larger.
          dblPageZoom += 0.1

          PmVisioPageParameters.SetPageZoom(dblPageZoom, visPage)
          tblLayout = PmAsdBlockLayoutTable.CreateGcmBlockLayoutTable(params.PageBlocks, params.PageRootBlock, params.PageIndexStart, params.PageIndexEnd, strError)

NextLayoutAttempt:
        Loop

      End If


      If params.WarningLevel >= 2 Then
        ' Move all the entries into poisition before starting the next step
        collMessages.Add(New SwMessage("Moving all the entries into position", SwMessageType.Info, 0), 1)
      End If

      ' Runs once after the loop, including after the 50-column abort, so the shapes end up where
      ' the last table put them.
      tblLayout.MoveEntriesToVirtualPosition()

      ' Draw ruler marks on title block
      If collSubPages.Count = 0 Then

        ' Rulers are drawn after layout; when the page was split, they go on each sub-page's own
        ' title block.
        Me.DrawTitleBlockRulers(titleBlockShape)

      Else
        For Each subPage As LayoutVisioPageSubPage In collSubPages
          Me.DrawTitleBlockRulers(subPage.TitleBlockShape)
        Next subPage
      End If

      ' Reports at least 1, even for an unsplit page whose sub-page list is empty.
      params.SubPageCount = Math.Max(collSubPages.Count, 1)

      ' Positions are saved only when a database is named. A save error skips the timing message
      ' and is shown in the message box.
      If params.DatabaseFileName <> String.Empty Then
        ' Store each block's position for later use
        strError = Me.SaveBlockPageLocationToDatabase(params, tblLayout)
        If strError <> String.Empty Then GoTo LayoutVisioPageExit
      End If

      If params.WarningLevel >= 2 Then collMessages.Add(New SwMessage("Page " & params.PageNumber.ToString & " created in " & SwDouble.Format(Now.Subtract(dtStart).TotalSeconds, "#.0", False) & " seconds", SwMessageType.Info, 0), 1)
      System.GC.Collect()

LayoutVisioPageExit:
      ' Error paths arrive here with strError set, show it in a modal message box, and still
      ' return the collected messages.
      If strError <> "" Then
        MessageBox.Show(strError, "PmVisioDocument", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If

      Return collMessages

    End Function

    ''' <summary>
    ''' Writes each combined page block's page number, sub-page number, page name, layout column and
    ''' row, and current pin X and Y into its Blocks row, matched by BlockID. It stops at the first
    ''' failure or at an update that touches no row, and returns the error text. Every block needs a
    ''' VisShape and a LayoutEntry with a column, which LayoutVisioPage provides.
    ''' </summary>
    Public Function SaveBlockPageLocationToDatabase(params As LayoutVisioPageParameters, tblLayout As PmAsdBlockLayoutTable) As String
      ' Store each block's first page and block's position for use in the remaining routines

      Dim strError As String = String.Empty
      Dim strSql As String = String.Empty

      Dim connection As SwDbConnection = Nothing

      If params.DatabaseFileName = String.Empty Then
        strError = "Unable to Update Block Data with Page Position: No database file name specified"
        GoTo UpdateBlockPageLocationToDatabaseExit
      End If

      connection = New SwDbConnection(params.DatabaseFileName)

      Dim cmd As SwDbCommand
      ' A Nothing result means the connection could not be opened, and strError is then returned
      ' as is.
      cmd = connection.Open(strError)
      If cmd Is Nothing Then GoTo UpdateBlockPageLocationToDatabaseExit

      For Each block As VeltaLiaAsdBlockNode In params.PageBlocksCombined

        ' Get the layout column entry's pin X and Y 
        Dim visShape As New SwVisioShape(block.VisShape)

        Dim intSubPageNumber As Integer = 0
        ' A column without a sub-page stores 0, which the block index later prints without a
        ' sub-page letter.
        If block.LayoutEntry.Column.SubPage Is Nothing = False Then intSubPageNumber = block.LayoutEntry.Column.SubPage.SubPageNumber

        strSql = "UPDATE Blocks SET PageNumber = " & SwString.StrSqlParam(params.PageNumber, False) & "PageSubPageNumber = " & SwString.StrSqlParam(intSubPageNumber, False) & "PageName = " & SwString.StrSqlParam(params.PageName, 50, False) & "LayoutColumnNumber = " & SwString.StrSqlParam(block.LayoutEntry.Column.ColumnNumber, False) & "LayoutRowNumber = " & SwString.StrSqlParam(block.LayoutEntry.RowNumber, False) & "PageX = " & SwString.StrSqlParam(visShape.PinX, False) & "PageY = " & SwString.StrSqlParam(visShape.PinY, True) & " WHERE BlockID = " & block.BlockID.ToString

        Dim intRecordsAffected As Integer
        intRecordsAffected = cmd.ExecuteNonQuery(strSql, strError)

        If strError <> String.Empty Then
          strError = SwString.StrSqlErrorMsg("Unable to Update Position of Block", strError, strSql)
          GoTo UpdateBlockPageLocationToDatabaseExit
        ElseIf intRecordsAffected = 0 Then
          strError = SwString.StrSqlErrorMsg("Unable to Update Position of Block", "No records affected", strSql)
          GoTo UpdateBlockPageLocationToDatabaseExit
        End If

      Next block

UpdateBlockPageLocationToDatabaseExit:
      ' Reached on success and on every error jump, so an opened connection is closed either way.
      If connection Is Nothing = False Then connection.Close()
      Return strError
    End Function

    ''' <summary>
    ''' Creates one page with a title block, no ruler marks, and eleven VEO blocks for groups 0 to
    ''' 10 on a grid four wide. params.VeoInfo.VeoGroups must hold at least eleven entries.
    ''' </summary>
    Public Function LayoutVisioVeoGroupPage(params As LayoutVisioPageParameters) As SwMessageCollection

      Dim strError As String = String.Empty
      Dim collMessages As New SwMessageCollection
      Dim dtStart As DateTime = Now

      If params.WarningLevel >= 2 Then collMessages.Add(New SwMessage("Creating Page " & params.PageName & " (Page " & params.PageNumber.ToString & " of " & params.PageCount.ToString & ")", SwMessageType.Info, 0))

      ' Create the Visio Page
      Dim visPage As Visio.Page
      visPage = Me.CreateNewPage(params.PageName)
      params.VisioPage = visPage

      ' Add title block
      Dim titleBlockShape As SwVisioShape
      titleBlockShape = Me.DropTitleBlock(visPage, params.PageSystemName, False)
      titleBlockShape.SetCellStringValue("Prop.B1", params.PageNumber.ToString)
      titleBlockShape.SetCellStringValue("Prop.B2", params.PageCount.ToString)

      params.VisioPageID = visPage.ID
      If CType(visPage, Visio.IVPage).Shapes.Count > 0 Then params.TBShapeID = CType(CType(visPage, Visio.IVPage).Shapes, Visio.IVShapes).Item(1).ID

      If Not params.StatusTextBox Is Nothing Then
        params.StatusTextBox.Text = "Creating VEO Group Page..."
        Application.DoEvents()
      End If

      If Not params.StatusProgressBar Is Nothing Then
        params.StatusProgressBar.Value = 0
        ' Eleven matches the eleven groups dropped by the loop.
        params.StatusProgressBar.Maximum = 11
      End If

      For intBlockNum As Integer = 0 To 10

        If Not params.StatusProgressBar Is Nothing Then
          params.StatusProgressBar.Value += 1
        End If
        Application.DoEvents()

        Dim veoGroup As VeoGroupInfo = params.VeoInfo.VeoGroups(intBlockNum)

        ' Grid position: column n Mod 4 steps 3.375 across from 2.75, and row n \ 4 steps 3.25
        ' down from 10.25. Example: group 5 lands at (6.125, 7.0) and group 10 at (9.5, 3.75).
        Dim dblBlockPinX As Double = 2.75 + 3.375 * (intBlockNum Mod 4)
        Dim dblBlockPinY As Double = 10.25 - 3.25 * (intBlockNum \ 4)

        Me.DropVeoBlock(visPage, veoGroup, dblBlockPinX, dblBlockPinY)
      Next intBlockNum

      If params.WarningLevel >= 2 Then collMessages.Add(New SwMessage("Page " & params.PageNumber.ToString & " created in " & SwDouble.Format(Now.Subtract(dtStart).TotalSeconds, "#.0", False) & " seconds", SwMessageType.Info, 0), 1)
      System.GC.Collect()

      If strError <> "" Then
        MessageBox.Show(strError, "PmVisioDocument", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If
      Return collMessages


    End Function

    ''' <summary>
    ''' Divides by IndexPageColumnsPerPage, so the page count matches the columns
    ''' LayoutVisioMergedIndexPage places.
    ''' </summary>
    Public Shared Function LayoutVisioMergedIndexPageCount(params As PmAsdBlockDocumenterParameters, boolAddLcmVeoColumn As Boolean) As Integer
      ' Example: 3 block index columns, 2 reverse index columns and a VEO column make 6 columns,
      ' so Ceiling(6 / 4) = 2 pages.
      Dim intColumns As Integer = LayoutVisioMergedIndexColumnCount(params, boolAddLcmVeoColumn)
      Return CInt(Math.Ceiling(intColumns / IndexPageColumnsPerPage))
    End Function

    ''' <summary>
    ''' Queries the database twice per call, once for each index. The optional extra column is the
    ''' VEO column that LayoutVisioMergedIndexPage places last.
    ''' </summary>
    Public Shared Function LayoutVisioMergedIndexColumnCount(params As PmAsdBlockDocumenterParameters, boolAddLcmVeoColumn As Boolean) As Integer

      Dim colsBlockIndex As Integer = LayoutVisioBlockIndexColumnCount(params)
      Dim colsRevBlockIndex As Integer = LayoutVisioRevBlockIndexColumnCount(params, params.BlockFormat)
      Dim intNumColumns As Integer = colsBlockIndex + colsRevBlockIndex
      If boolAddLcmVeoColumn = True Then intNumColumns += 1
      Return intNumColumns
    End Function

    ''' <summary>
    ''' Draws merged index sub-page intIndexSubPageNumber, counted from 1. Columns are numbered
    ''' across all sub-pages: block index columns first, then reverse block index columns, then the
    ''' optional VEO column. With no page passed, it creates its own page and title block and
    ''' spreads its columns over 15 units; with a page passed, it draws onto that page in fixed
    ''' 3.75-wide slots aligned to the right.
    ''' </summary>
    Public Function LayoutVisioMergedIndexPage(params As LayoutVisioPageParameters, intIndexSubPageNumber As Integer, Optional visPage As Visio.Page = Nothing) As SwMessageCollection

      Dim strError As String = String.Empty
      Dim boolVisioPageSpecified As Boolean = visPage Is Nothing = False

      Dim collMessages As New SwMessageCollection
      Dim dtStart As DateTime = Now

      If boolVisioPageSpecified = False Then
        ' Create one page

        If params.WarningLevel >= 2 Then collMessages.Add(New SwMessage("Creating Page " & params.PageName & " (Page " & params.PageNumber.ToString & " of " & params.PageCount.ToString & ")", SwMessageType.Info, 0))

        ' Create the Visio Page
        visPage = Me.CreateNewPage(params.PageName)
        params.VisioPage = visPage

        ' Add title block
        Dim titleBlockShape As SwVisioShape
        titleBlockShape = Me.DropTitleBlock(visPage, params.PageSystemName, False)
        titleBlockShape.SetCellStringValue("Prop.B1", params.PageNumber.ToString)
        titleBlockShape.SetCellStringValue("Prop.B2", params.PageCount.ToString)

        params.VisioPageID = visPage.ID
        If CType(visPage, Visio.IVPage).Shapes.Count > 0 Then params.TBShapeID = CType(CType(visPage, Visio.IVPage).Shapes, Visio.IVShapes).Item(1).ID

        If Not params.StatusTextBox Is Nothing Then
          params.StatusTextBox.Text = "Creating MERGED INDEX Page..."
          Application.DoEvents()
        End If
      End If

      ' Number of 3.75-wide slots assumed when drawing onto a page passed in by the caller.
      Const MAX_COL_PER_INDEX_PAGE As Integer = 4


      ' Recounted from the database on every call, so the column ranges line up with the row
      ' counts of the tables read below as long as the data does not change in between.
      Dim intNumberOfBlockIndexColumns As Integer = LayoutVisioBlockIndexColumnCount(params.DatabaseFileName)
      Dim intNumberOfRevBlockIndexColumns As Integer = LayoutVisioRevBlockIndexColumnCount(params.DatabaseFileName, params.BlockFormat)

      ' This is the total number of columns on the page (max number of columns can be 7
      ' if a VEO group is added to the page; true number is likely less.
      Dim intNumberOfMergedPageColumns As Integer = intNumberOfBlockIndexColumns + intNumberOfRevBlockIndexColumns
      If params.AddVeoGroupsToIndexPage = True Then intNumberOfMergedPageColumns += 1

      ' This is the first and last column to be placed on the index page
      Dim intColumnStart As Integer = (intIndexSubPageNumber - 1) * IndexPageColumnsPerPage
      ' Example: sub-page 2 with 6 merged columns covers columns 4 to Min(7, 5) = 5, which is two
      ' columns.
      Dim intColumnEnd As Integer = Min((intIndexSubPageNumber) * IndexPageColumnsPerPage - 1, intNumberOfMergedPageColumns - 1)

      ' Total number of columns on the page
      Dim intTotalColumnsOnPage As Integer = intColumnEnd - intColumnStart + 1

      ' Each table is read at most once per call, and only when one of this sub-page's columns
      ' needs it.
      Dim dtDataTableNonConnBlocks As DataTable = Nothing
      Dim dtDataTableRevBlockIndex As DataTable = Nothing

      For intColNum As Integer = intColumnStart To intColumnEnd

        ' Assume that there are no more than four columns on the page  
        Dim dblColPinX As Double = 0.5 + ((0.5 + (intColNum - intColumnStart)) * (15 / intTotalColumnsOnPage))
        ' On the caller's page, the columns are shifted right by the unused slots, so 2 columns
        ' use slots 2 and 3 at x = 9.875 and 13.625. On its own page, the 15 units are shared, so
        ' 2 columns sit at 4.25 and 11.75.
        If boolVisioPageSpecified = True Then
          Dim intShift As Integer = MAX_COL_PER_INDEX_PAGE - intTotalColumnsOnPage
          dblColPinX = 0.5 + ((0.5 + (intColNum - intColumnStart + intShift)) * 3.75)
        Else
          dblColPinX = 0.5 + ((0.5 + (intColNum - intColumnStart)) * (15 / intTotalColumnsOnPage))
        End If
        Dim dblColPinY As Double = 10.25


        ' The VEO column is the last merged column. It shows groups 0 and 1, the second 4 units
        ' below the first, and stays blank when VeoInfo is Nothing.
        If params.AddVeoGroupsToIndexPage = True AndAlso intColNum = intNumberOfMergedPageColumns - 1 Then
          If params.VeoInfo Is Nothing = False Then
            Me.DropVeoBlock(visPage, params.VeoInfo.VeoGroups(0), dblColPinX, dblColPinY)
            Me.DropVeoBlock(visPage, params.VeoInfo.VeoGroups(1), dblColPinX, dblColPinY - 4)
          End If
        ElseIf intColNum < intNumberOfBlockIndexColumns Then
          If dtDataTableNonConnBlocks Is Nothing Then dtDataTableNonConnBlocks = LayoutVisioBlockIndexGetDataTable(params.DatabaseFileName, strError)
          If dtDataTableNonConnBlocks Is Nothing Then GoTo LayoutVisioMergedIndexPage_Exit

          ' Rows for block index column c run from c × 90 to (c + 1) × 90 − 1, clipped to the last
          ' row; for example, column 1 of 150 rows covers rows 90 to 149.
          Dim intBlockNumStart As Integer = intColNum * IndexPageBlocksPerColumn
          Dim intBlockNumEnd As Integer = Min((intColNum + 1) * IndexPageBlocksPerColumn - 1, dtDataTableNonConnBlocks.Rows.Count - 1)
          strError = Me.LayoutVisioBlockIndexShape(visPage, dblColPinX, dblColPinY, dtDataTableNonConnBlocks, intBlockNumStart, intBlockNumEnd)
          If strError <> String.Empty Then GoTo LayoutVisioMergedIndexPage_Exit
        Else
          If dtDataTableRevBlockIndex Is Nothing Then dtDataTableRevBlockIndex = LayoutVisioRevBlockIndexGetDataTable(params.DatabaseFileName, params.BlockFormat, strError)
          If dtDataTableRevBlockIndex Is Nothing Then GoTo LayoutVisioMergedIndexPage_Exit

          ' Reverse columns are counted from the first reverse column: with 3 block index columns,
          ' merged column 4 is reverse column 1 and shows rows 90 to 179.
          Dim intRevBlockIndexColNum As Integer = intColNum - intNumberOfBlockIndexColumns
          Dim intRevBlockIndexItemNumStart As Integer = intRevBlockIndexColNum * IndexPageBlocksPerColumn
          Dim intRevBlockIndexItemNumEnd As Integer = Min((intRevBlockIndexColNum + 1) * IndexPageBlocksPerColumn - 1, dtDataTableRevBlockIndex.Rows.Count - 1)
          strError = Me.LayoutVisioRevBlockIndexShape(visPage, dblColPinX, dblColPinY, dtDataTableRevBlockIndex, intRevBlockIndexItemNumStart, intRevBlockIndexItemNumEnd, params.BlockFormat)
          If strError <> String.Empty Then GoTo LayoutVisioMergedIndexPage_Exit

        End If
      Next intColNum

      If boolVisioPageSpecified = False Then
        If params.WarningLevel >= 2 Then collMessages.Add(New SwMessage("Page " & params.PageNumber.ToString & " created in " & SwDouble.Format(Now.Subtract(dtStart).TotalSeconds, "#.0", False) & " seconds", SwMessageType.Info, 0), 1)
      End If
      System.GC.Collect()

LayoutVisioMergedIndexPage_Exit:

      If strError <> "" Then
        MessageBox.Show(strError, "PmVisioDocument", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If

      Return collMessages

    End Function

    ''' <summary>
    ''' Overload that takes the database path from the documenter parameters.
    ''' </summary>
    Public Shared Function LayoutVisioBlockIndexColumnCount(params As PmAsdBlockDocumenterParameters) As Integer
      Return LayoutVisioBlockIndexColumnCount(params.DatabaseFileName)
    End Function

    ''' <summary>
    ''' Counts the Blocks rows whose BlockType is not PMSYS, the same filter the data table uses,
    ''' and divides by IndexPageBlocksPerColumn, rounding up; for example, 181 blocks give 3
    ''' columns.
    ''' </summary>
    Public Shared Function LayoutVisioBlockIndexColumnCount(strDatabaseFileName As String) As Integer

      Dim connection As New SwDbConnection(SwDbNetProvider.AccessOleDb, "")
      connection.FileName = strDatabaseFileName

      Dim strSql As String
      strSql = "SELECT Count(*) FROM Blocks WHERE BlockType <> 'PMSYS'"

      Dim strError As String = String.Empty
      Dim intTotalBlocks As Integer
      intTotalBlocks = connection.ExecuteScalarInteger(strSql, strError, 0)

      Dim intNumberOfColumns As Integer
      intNumberOfColumns = CInt(Math.Ceiling(intTotalBlocks / IndexPageBlocksPerColumn))

      Return intNumberOfColumns

    End Function

    ''' <summary>
    ''' Uses the same filter as the count, ordered by type, type index and name, so the column
    ''' ranges computed from the count index into these rows.
    ''' </summary>
    Public Shared Function LayoutVisioBlockIndexGetDataTable(strDatabaseFileName As String, ByRef strError As String) As DataTable

      Dim connection As New SwDbConnection(SwDbNetProvider.AccessOleDb, "")
      connection.FileName = strDatabaseFileName

      Dim strSql As String
      strSql = "SELECT * FROM Blocks WHERE BlockType <> 'PMSYS' ORDER BY BlockType, BlockTypeIndex, BlockName"

      Dim dt As DataTable
      dt = connection.ExecuteDataTable(strSql, "Blocks", strError)
      If dt Is Nothing Then Return Nothing Else Return dt

    End Function

    ''' <summary>
    ''' Fills one block index column with a header line and one line per row from intRowStart to
    ''' intRowEnd, both inclusive. The name is BlockType, then :TypeIndex when above 0, then
    ''' :BlockName when not empty: ("AI", 3, "FLOW1") gives AI:3:FLOW1 and ("AI", 0, "") gives AI.
    ''' The method always returns an empty string.
    ''' </summary>
    Public Function LayoutVisioBlockIndexShape(visPage As Visio.Page, dblXPos As Double, dblYPos As Double, dtBlocks As DataTable, _
      intRowStart As Integer, intRowEnd As Integer) As String
      Dim strError As String = String.Empty

      Dim visShape As Visio.Shape

      ' Create an index block and find the dependant shape that contains the connection list
      visShape = Me.DropBlockIndexBlock(visPage, dblXPos, dblYPos)
      Dim visIndexText As Visio.Shape = SwVisioShape.FindSubShapeByCellValue(visShape, "Prop.PmShapeClass", "Pm.Shape.BlockIndexText")

      Dim sb As New StringBuilder
      sb.Append("Block Name" & vbTab & "Pg Name" & vbTab & "Pg #" & vbTab & "(X,Y)" & vbCrLf)

      ' Set up the tabstarts
      SwVisioShape.SetFontSize(visIndexText, 6)
      ' Three tab stops line up the four tab-separated fields of the header and data lines.
      SwVisioShape.SetTabStops(visIndexText, New Double() {0.95, 1.95, 2.25}, New String() {"L", "C", "C"})

      Dim dr As DataRow
      For intRow As Integer = intRowStart To intRowEnd
        dr = dtBlocks.Rows(intRow)

        Dim strBlockType As String = SwDataRow.GetStringValue(dr, "BlockType", "", "")
        Dim strBlockName As String = SwDataRow.GetStringValue(dr, "BlockName", "", "")
        Dim intBlockTypeIndex As Integer = SwDataRow.GetIntegerValue(dr, "BlockTypeIndex", 0, 0)

        Dim strBlockFullName As String = strBlockType
        If intBlockTypeIndex > 0 Then strBlockFullName &= ":" & intBlockTypeIndex.ToString
        If strBlockName <> String.Empty Then strBlockFullName &= ":" & strBlockName

        Dim strPageName As String = SwDataRow.GetStringValue(dr, "PageName", "", "")
        Dim intPageNumber As Integer = SwDataRow.GetIntegerValue(dr, "PageNumber", 0, 0)
        Dim intPageSubPageNumber As Integer = SwDataRow.GetIntegerValue(dr, "PageSubPageNumber", 0, 0)
        ' Positions are rounded to whole units with Math.Round's default banker's rounding, so 6.4
        ' gives 6 and 2.5 gives 2.
        Dim intPageX As Integer = CInt(Math.Round(SwDataRow.GetDoubleValue(dr, "PageX", 0, 0), 0))
        Dim intPageY As Integer = CInt(Math.Round(SwDataRow.GetDoubleValue(dr, "PageY", 0, 0), 0))

        ' show page number # only if sub page number is zero
        Dim strPageNumber As String = intPageNumber.ToString
        ' A sub-page number n adds a letter, so page 4 on sub-page 2 reads 4(b).
        If intPageSubPageNumber <> 0 Then strPageNumber &= "(" & Chr(96 + intPageSubPageNumber) & ")"

        ' Rows whose page number reads as 0 get only the block name, without page or position
        ' columns.
        If intPageNumber > 0 Then
          sb.Append(strBlockFullName & vbTab & strPageName & vbTab & strPageNumber & vbTab & "(" & intPageX.ToString & ", " & intPageY.ToString & ")" & vbCrLf)
        Else
          sb.Append(strBlockFullName & vbCrLf)
        End If
      Next
      SwVisioShape.SetText(visIndexText, sb.ToString)

      Return strError

    End Function

    ''' <summary>
    ''' Overload that takes the database path from the documenter parameters.
    ''' </summary>
    Public Shared Function LayoutVisioRevBlockIndexColumnCount(params As PmAsdBlockDocumenterParameters, intBlockFormat As VeltaLiaAsdBlockFormat) As Integer
      Return LayoutVisioRevBlockIndexColumnCount(params.DatabaseFileName, intBlockFormat)
    End Function

    ''' <summary>
    ''' Counts output attributes joined to every attribute whose value points at them. The join key
    ''' is BlockTNA for the Original and OldSchool formats, and BlockTIA, with or without a leading
    ''' minus, for the None and Database formats. Grouping by AttributeType with HAVING 'O' leaves a
    ''' single count row, which is divided by IndexPageBlocksPerColumn and rounded up.
    ''' </summary>
    Public Shared Function LayoutVisioRevBlockIndexColumnCount(strDatabaseFileName As String, intBlockFormat As VeltaLiaAsdBlockFormat) As Integer

      Dim connection As New SwDbConnection(SwDbNetProvider.AccessOleDb, "")
      connection.FileName = strDatabaseFileName

      Dim strSql As String = String.Empty

      Select Case intBlockFormat
        Case VeltaLiaAsdBlockFormat.Original, VeltaLiaAsdBlockFormat.OldSchool
          strSql = "SELECT Count(qryBlockAttributes.BlockType) AS CountOfBlockType FROM qryBlockAttributes AS qryBlockAttributes_PointToOutputs INNER JOIN qryBlockAttributes ON qryBlockAttributes_PointToOutputs.AttributeValue = qryBlockAttributes.BlockTNA GROUP BY qryBlockAttributes.AttributeType HAVING qryBlockAttributes.AttributeType = 'O'"

        Case VeltaLiaAsdBlockFormat.None, VeltaLiaAsdBlockFormat.Database
          strSql = "SELECT Count(qryBlockAttributes.BlockTINA) AS CountOfBlockTINA FROM qryBlockAttributes AS qryBlockAttributes_PointToOutputs INNER JOIN qryBlockAttributes ON (qryBlockAttributes_PointToOutputs.AttributeValue = qryBlockAttributes.BlockTIA OR qryBlockAttributes_PointToOutputs.AttributeValue = '-' & qryBlockAttributes.BlockTIA) GROUP BY qryBlockAttributes.AttributeType HAVING qryBlockAttributes.AttributeType = 'O'"

      End Select

      Dim strError As String = String.Empty
      Dim intTotalBlocks As Integer
      intTotalBlocks = connection.ExecuteScalarInteger(strSql, strError, 0)

      Return CInt(Math.Ceiling(intTotalBlocks / IndexPageBlocksPerColumn))

    End Function

    ''' <summary>
    ''' Lists each pointed-to output once per attribute pointing at it, using the same join as the
    ''' count so the row count matches the column count. Each format orders its rows differently and
    ''' names the pointer column PointedToByTNA or PointedToByTINA.
    ''' </summary>
    Public Shared Function LayoutVisioRevBlockIndexGetDataTable(strDatabaseFileName As String, intBlockFormat As VeltaLiaAsdBlockFormat, ByRef strError As String) As DataTable

      Dim dtD As DataTable = Nothing

      Dim connection As New SwDbConnection(SwDbNetProvider.AccessOleDb, "")
      connection.FileName = strDatabaseFileName

      Dim strSql As String = String.Empty

      Select Case intBlockFormat
        Case VeltaLiaAsdBlockFormat.Original, VeltaLiaAsdBlockFormat.OldSchool
          strSql = "SELECT qryBlockAttributes.BlockType, qryBlockAttributes.BlockTypeIndex, qryBlockAttributes.BlockName, qryBlockAttributes.AttributeName, qryBlockAttributes.BlockTNA, qryBlockAttributes_PointToOutputs.BlockTNA AS PointedToByTNA " & _
            " FROM qryBlockAttributes AS qryBlockAttributes_PointToOutputs INNER JOIN qryBlockAttributes ON (qryBlockAttributes_PointToOutputs.AttributeValue = qryBlockAttributes.BlockTNA) WHERE qryBlockAttributes.AttributeType = 'O' ORDER BY qryBlockAttributes.BlockTNA, qryBlockAttributes_PointToOutputs.BlockTNA"

        Case VeltaLiaAsdBlockFormat.None, VeltaLiaAsdBlockFormat.Database
          strSql = "SELECT qryBlockAttributes.BlockType, qryBlockAttributes.BlockTypeIndex, qryBlockAttributes.BlockName, qryBlockAttributes.AttributeName, qryBlockAttributes.BlockTINA, qryBlockAttributes_PointToOutputs.BlockTINA AS PointedToByTINA " & _
            " FROM qryBlockAttributes AS qryBlockAttributes_PointToOutputs INNER JOIN qryBlockAttributes ON (qryBlockAttributes_PointToOutputs.AttributeValue = qryBlockAttributes.BlockTIA OR qryBlockAttributes_PointToOutputs.AttributeValue = '-' & qryBlockAttributes.BlockTIA) WHERE qryBlockAttributes.AttributeType = 'O' ORDER BY qryBlockAttributes.BlockType, qryBlockAttributes.BlockTypeIndex, qryBlockAttributes_PointToOutputs.BlockTIA"

      End Select
      dtD = connection.ExecuteDataTable(strSql, "Blocks", strError)
      If dtD Is Nothing Then Return Nothing Else Return dtD

    End Function

    ''' <summary>
    ''' Fills one reverse index column with block name, output attribute and pointing block on each
    ''' line. Repeated names are blanked, so each block and each of its outputs is named only on its
    ''' first line; the method always returns an empty string.
    ''' </summary>
    Public Function LayoutVisioRevBlockIndexShape(visPage As Visio.Page, dblXPos As Double, dblYPos As Double, dtItems As DataTable, intRowStart As Integer, _
        intRowEnd As Integer, intBlockFormat As VeltaLiaAsdBlockFormat) As String
      Dim strError As String = String.Empty

      Dim visShape As Visio.Shape

      ' Create an index block and find the dependant shape that contains the connection list
      visShape = Me.DropBlockIndexBlock(visPage, dblXPos, dblYPos)
      Dim visIndexText As Visio.Shape = SwVisioShape.FindSubShapeByCellValue(visShape, "Prop.PmShapeClass", "Pm.Shape.BlockIndexText")

      ' 0.5 / 6 inch is 6 points.
      SwVisioShape.SetCellDoubleValue(visIndexText, "Char.Size", 0.5 / 6)
      SwVisioShape.SetTabStops(visIndexText, New Double() {0.9, 1.35}, New String() {"L", "L"})

      Dim sb As New StringBuilder
      sb.Append("Block Name" & vbTab & "Output" & vbTab & "Pointed To By" & vbCrLf)


      Dim dr As DataRow
      ' The repeat tracking starts empty for every shape, so the first line of each column always
      ' repeats the block and output names.
      Dim strLastBlockFullName As String = String.Empty
      Dim strLastAttrName As String = String.Empty

      For intRow As Integer = intRowStart To intRowEnd
        dr = dtItems.Rows(intRow)

        Dim strBlockType As String = SwDataRow.GetStringValue(dr, "BlockType", "", "")
        Dim strBlockName As String = SwDataRow.GetStringValue(dr, "BlockName", "", "")
        Dim intBlockTypeIndex As Integer = SwDataRow.GetIntegerValue(dr, "BlockTypeIndex", 0, 0)

        Dim strBlockFullName As String = strBlockType
        If intBlockTypeIndex > 0 Then strBlockFullName &= ":" & intBlockTypeIndex.ToString
        If strBlockName <> String.Empty Then strBlockFullName &= ":" & strBlockName

        Dim strAttrName As String = SwDataRow.GetStringValue(dr, "AttributeName", "", "")

        Dim strPtrBlockTnaOrTia As String
        Select Case intBlockFormat
          Case VeltaLiaAsdBlockFormat.Original, VeltaLiaAsdBlockFormat.OldSchool
            strPtrBlockTnaOrTia = SwDataRow.GetStringValue(dr, "PointedToByTNA", "", "")

          Case VeltaLiaAsdBlockFormat.None, VeltaLiaAsdBlockFormat.Database
            strPtrBlockTnaOrTia = SwDataRow.GetStringValue(dr, "PointedToByTINA", "", "")

          Case Else
            strPtrBlockTnaOrTia = String.Empty
        End Select

        ' Example: rows (AI:1, OUT, X), (AI:1, OUT, Y) and (AI:1, DV, Z) print as AI:1/OUT/X, then
        ' blank/blank/Y, then blank/DV/Z. A new block name resets both trackers.
        If strBlockFullName = strLastBlockFullName Then
          strBlockFullName = String.Empty
          If strAttrName = strLastAttrName Then
            strAttrName = String.Empty
          Else
            strLastAttrName = strAttrName
          End If
        Else
          strLastBlockFullName = strBlockFullName
          strLastAttrName = strAttrName
        End If


        sb.Append(strBlockFullName & vbTab & strAttrName & vbTab & strPtrBlockTnaOrTia & vbCrLf)
      Next
      SwVisioShape.SetText(visIndexText, sb.ToString)

      Return strError

    End Function

    ''' <summary>
    ''' Inputs for one page layout call plus values written back: the layout methods fill VisioPage,
    ''' VisioPageID, TBShapeID and SubPageCount, and TitleBlockSystemName can be filled from
    ''' PageSystemName.
    ''' </summary>
    Public Class LayoutVisioPageParameters

      Public BlockFormat As VeltaLiaAsdBlockFormat

      Public AllBlocks As VeltaLiaAsdBlockList
      ''' <summary>
      ''' PageBlocks and PageRootBlock are parallel arrays; only indices PageIndexStart to
      ''' PageIndexEnd are combined onto one page.
      ''' </summary>
      Public PageBlocks() As VeltaLiaAsdBlockList
      Public PageRootBlock() As VeltaLiaAsdBlockNode
      Public PageIndexStart As Integer
      Public PageIndexEnd As Integer
      Public PageName As String
      Public PageNumber As Integer
      Public PageCount As Integer
      Public PageSystemName As String
      Public MaximumColumns As Integer
      Public ShowBlockNotes As Boolean
      Public MinimizeParameters As Boolean
      Public ShowConnectors As Boolean
      Public StatusTextBox As TextBox
      Public StatusProgressBar As ProgressBar
      ''' <summary>
      ''' Message detail threshold: 2 adds progress messages, 3 adds column-shift details, and 4
      ''' writes merge traces to the debug output.
      ''' </summary>
      Public WarningLevel As Integer = 1
      Public TitleBlockJobNumber As String
      Public TitleBlockFileName As String
      Public TitleBlockSystemName As String
      Public DatabaseFileName As String
      Public VeoInfo As VeoInfo
      Public AddVeoGroupsToIndexPage As Boolean
      ''' <summary>
      ''' Extra empty column slots, counted in the width divisor of an unsplit page and passed to
      ''' the router.
      ''' </summary>
      Public ReserveRightColumnCount As Integer

      Public VisioPage As Visio.Page
      Public VisioPageID As Integer
      Public TBShapeID As Integer
      Public SubPageCount As Integer

      Public RouterColorStreetsAndAvenues As Boolean
      ''' <summary>
      ''' True by default, so the PmRouter is tried before the plain glued connectors.
      ''' </summary>
      Public RouterUsePmRouter As Boolean = True

      ''' <summary>
      ''' Single-list form: wraps the block list and its page root into one-element arrays, with
      ''' start and end index 0.
      ''' </summary>
      Public Sub New(intBlockFormat As VeltaLiaAsdBlockFormat, collAllBlocks As VeltaLiaAsdBlockList, collPageBlocks As VeltaLiaAsdBlockList, blockPageRoot As VeltaLiaAsdBlockNode,
        ByVal strPageName As String, ByVal intPageNumber As Integer,
        ByVal intPageCount As Integer, ByVal strPageSystemName As String, intMaximumColumns As Integer,
        boolShowBlockNotes As Boolean, boolMinimizeParameters As Boolean, boolShowConnectors As Boolean, txtStatus As TextBox, pbStatus As ProgressBar, strDatabaseFileName As String)
        Me.BlockFormat = intBlockFormat

        Me.AllBlocks = collAllBlocks
        Me.PageBlocks = New VeltaLiaAsdBlockList() {collPageBlocks}
        Me.PageRootBlock = New VeltaLiaAsdBlockNode() {blockPageRoot}
        Me.PageIndexStart = 0
        Me.PageIndexEnd = 0
        Me.PageName = strPageName
        Me.PageNumber = intPageNumber
        Me.PageCount = intPageCount
        Me.PageSystemName = strPageSystemName
        Me.MaximumColumns = intMaximumColumns
        Me.ShowBlockNotes = boolShowBlockNotes
        Me.MinimizeParameters = boolMinimizeParameters
        Me.ShowConnectors = boolShowConnectors
        Me.StatusTextBox = txtStatus
        Me.StatusProgressBar = pbStatus
        Me.DatabaseFileName = strDatabaseFileName
      End Sub

      ''' <summary>
      ''' Multi-list form: the arrays are kept as given, and the index range picks which of them
      ''' share the page.
      ''' </summary>
      Public Sub New(intBlockFormat As VeltaLiaAsdBlockFormat, collAllBlocks As VeltaLiaAsdBlockList, collPageBlocks() As VeltaLiaAsdBlockList,
        blockPageRoot() As VeltaLiaAsdBlockNode, intPageIndexStart As Integer, intPageIndexEnd As Integer, strPageName As String,
        intPageNumber As Integer, intPageCount As Integer, strPageSystemName As String, intMaximumColumns As Integer,
        boolShowBlockNotes As Boolean, boolMinimizeParameters As Boolean, boolShowConnectors As Boolean, txtStatus As TextBox,
        pbStatus As ProgressBar, strDatabaseFileName As String)
        Me.BlockFormat = intBlockFormat

        Me.AllBlocks = collAllBlocks
        Me.PageBlocks = collPageBlocks
        Me.PageRootBlock = blockPageRoot
        Me.PageIndexStart = intPageIndexStart
        Me.PageIndexEnd = intPageIndexEnd
        Me.PageName = strPageName
        Me.PageNumber = intPageNumber
        Me.PageCount = intPageCount
        Me.PageSystemName = strPageSystemName
        Me.MaximumColumns = intMaximumColumns
        Me.ShowBlockNotes = boolShowBlockNotes
        Me.MinimizeParameters = boolMinimizeParameters
        Me.ShowConnectors = boolShowConnectors
        Me.StatusTextBox = txtStatus
        Me.StatusProgressBar = pbStatus
        Me.DatabaseFileName = strDatabaseFileName
      End Sub

      ''' <summary>
      ''' Returns a new list on every call, holding every block in the selected range in array
      ''' order. Its format is taken from the first selected list.
      ''' </summary>
      Public Function PageBlocksCombined() As VeltaLiaAsdBlockList
        Dim blockFormat As VeltaLiaAsdBlockFormat = Me.PageBlocks(Me.PageIndexStart).BlockFormat
        Dim collPageBlocks As New VeltaLiaAsdBlockList(blockFormat)

        For i As Integer = Me.PageIndexStart To Me.PageIndexEnd
          collPageBlocks.AddList(Me.PageBlocks(i))
        Next i

        Return collPageBlocks
      End Function

      ''' <summary>
      ''' Returns the page roots of the selected range in a new list on every call, skipping Nothing
      ''' entries.
      ''' </summary>
      Public Function PageRootBlocksCombined() As VeltaLiaAsdBlockList
        Dim blockFormat As VeltaLiaAsdBlockFormat = Me.PageBlocks(Me.PageIndexStart).BlockFormat
        Dim collPageBlocks As New VeltaLiaAsdBlockList(blockFormat)

        For i As Integer = Me.PageIndexStart To Me.PageIndexEnd
          If Me.PageRootBlock(i) Is Nothing = False Then collPageBlocks.Add(Me.PageRootBlock(i))
        Next i

        Return collPageBlocks
      End Function

    End Class

    ''' <summary>
    ''' One physical page of a split layout, holding layout columns LayoutColumnLeft through
    ''' LayoutColumnRight and the title block drawn on that page.
    ''' </summary>
    Public Class LayoutVisioPageSubPage

      Public VisioPage As Visio.Page
      Public SubPageNumber As Integer

      Public LayoutColumnLeft As Integer
      Public LayoutColumnRight As Integer
      Public AvenueLeft As PmRoutingAvenue
      Public AvenueRight As PmRoutingAvenue
      Public TitleBlockShape As SwVisioShape

      ''' <summary>
      ''' The range is inclusive, so columns 5 to 9 give 5.
      ''' </summary>
      Public ReadOnly Property ColumnCount() As Integer
        Get
          Return LayoutColumnRight - LayoutColumnLeft + 1
        End Get
      End Property

    End Class

  End Class

End Namespace
