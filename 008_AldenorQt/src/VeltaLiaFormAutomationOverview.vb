Imports System.Windows.Forms.VisualStyles
Imports Visio = Microsoft.Office.Interop.Visio
Imports Aldenor.Windows.Forms
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Applications.DesignerSuite
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Data

Public Class VeltaLiaFormAutomationOverview
    Private mvarRootNode As VeltaLiaGraphNode

    ''' <summary>
    ''' One instance is shared by the whole run and passed down the recursion. Although it is passed
    ''' ByVal, it is a class, so every level moves the same X/Y cursor and the same page counters.
    ''' </summary>
    Class GenerateAutoOverviewParameters
        'Spacing measurements in inches
        Public XStart As Double = 1.25
        ''' <summary>
        ''' Visio page coordinates grow upward, so the layout moves down the page by lowering Y.
        ''' </summary>
        Public YStart As Double = 10
        Public XInterDevice As Double = 1
        Public YInterDevice As Double = 1.5
        Public YHeadingTopMargin As Double = 1 'In addition to the spacing between devices, free space is inserted before each heading occurs to allow room for the heading, and for it to stand out from the prior devices in the list
        Public YHeadingBottomMargin As Double = 1 'Space left between last device and next heading (so, really, a subtrahend from YStart)
        Public HDeviceCountDefault As Integer = 8
        'Spacing for Sensors (on terminals)
        Public XDeltaSensor As Double = 0.2
        Public YDeltaSensor As Double = 0.28
        'Title block properties
        Public TitleBlockProjectName As String = String.Empty
        Public TitleBlockPageSystem As String = String.Empty
        'OTHER VARS
        'Vars for tracking the position on the page to drop the next shape
        Public X As Double
        Public Y As Double
        'Number of devices per row
        Public HDeviceCount As Integer = 8
        Public BusLabel As String = String.Empty
        'Vars for tracking what sort of title blocks to place on new pages
        Public SectionTitle As String = String.Empty
        Public SectionPageCount As Integer = 0
        Public TotalPageCount As Integer = 0
        'Parameters from the dialog
        Public DeviceCaptionFormatString As String = String.Empty
        'Procedure:
        Sub New()
            ' Places the cursor at the start position even before any page has been added.
            NewPage()
        End Sub
        Overloads Sub NewPage()
            X = XStart
            Y = YStart
            HDeviceCount = HDeviceCountDefault
        End Sub
        Overloads Function NewPage(ByVal visDoc As Visio.Document) As Visio.Page
            Dim pg As Visio.Page
            Dim shpTitleBlock As Visio.Shape

            NewPage()

            pg = visDoc.Pages.Add
            SectionPageCount = SectionPageCount + 1
            ' Example: the second page of section "Level 1" is named "Level 1 (Pg 2)".
            SwVisioPage.SetPageName(pg, SectionTitle & " (Pg " & SectionPageCount & ")")

            'Drop title block
            shpTitleBlock = pg.Drop(visDoc.Application.Documents("Page_Add_Ins.vss").Masters.ItemU("Title Block"), 1, 1)

            'Increment pg number
            TotalPageCount = TotalPageCount + 1

            'Set properties on the title block to capture the document info
            SwVisioShape.SetCellStringValue(shpTitleBlock, "Prop.B9", TitleBlockProjectName)
            SwVisioShape.SetCellStringValue(shpTitleBlock, "Prop.B22", TitleBlockPageSystem)
            SwVisioShape.SetCellStringValue(shpTitleBlock, "Prop.B6", SwDate.Format(Now, "mm/dd/yy"))
            SwVisioShape.SetCellStringValue(shpTitleBlock, "Prop.B1", TotalPageCount.ToString)

            Return pg
        End Function
        Sub NewBusRow()
            X = XStart
            Y = Y - YInterDevice
            HDeviceCount = HDeviceCountDefault
        End Sub
        Sub NewBusSection()
            X = XStart
            Y = Y - YHeadingBottomMargin
            HDeviceCount = HDeviceCountDefault
        End Sub

        Sub UpdateTotalPageCount(ByVal visDoc As Visio.Document)
            Dim pg As Visio.Page
            Dim shpTitleBlock As DsShape

            For Each pg In visDoc.Pages
                shpTitleBlock = DsVisioPage.FindTitleBlock(pg, -1)
                If shpTitleBlock IsNot Nothing Then
                    SwVisioShape.SetCellStringValue(shpTitleBlock.Shape, "Prop.B2", TotalPageCount.ToString)
                End If
            Next
        End Sub
    End Class

    Public Property RootNode() As VeltaLiaGraphNode
        Get
            RootNode = mvarRootNode
        End Get
        Set(ByVal value As VeltaLiaGraphNode)
            mvarRootNode = value
        End Set
    End Property

    Public Sub Initialize(ByVal qt As VeltaLiaGraphNode)
        RootNode = qt
        Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        'Set up event handlers to detect when the project is closing
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
    End Sub

    Private Sub VeltaLiaFormAutomationOverview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cbxDeviceCaptionFormatString.Items.Clear()
        cbxDeviceCaptionFormatString.Items.Add("%d%")
        cbxDeviceCaptionFormatString.Items.Add("%d%%br%%ls%")
        cbxDeviceCaptionFormatString.Items.Add("%d%%br%%li%")
        cbxDeviceCaptionFormatString.Items.Add("%d%%br%%da%")
        cbxDeviceCaptionFormatString.Items.Add("%d%%br%%ls%%br%%da%")
        cbxDeviceCaptionFormatString.Items.Add("%d%%br%%li%%br%%da%")

        ' The resource text holds the two characters \t; this turns them into real tabs.
        lblFormatStringExplanation.Text = lblFormatStringExplanation.Text.Replace("\t", vbTab)
    End Sub

    Private Sub StudioForm_ProjectClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Me.Close()
    End Sub
    Private Sub StudioForm_ProjectClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
    End Sub

    Private Sub VeltaLiaFormAutomationOverview_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
    End Sub

    Private Sub btnGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerate.Click
        Dim strErr As String

        strErr = GenerateAutomationOverview(RootNode)
        Call VeltaLiaMessageBox.ShowError(strErr)
        Me.Close()
    End Sub

    Private Function GenerateAutomationOverview(ByVal qtDevContainer As VeltaLiaDeviceContainerNode) As String
        Dim strErr As String = String.Empty
        Dim strVisioTemplateFileName As String
        Dim visDoc As Visio.Document
        Dim strDocVersionPath As String
        Dim i As Integer

        SwForm.HourglassOn(Me)

        'Open new Automation Overview doc from template
        strVisioTemplateFileName = SwFile.ApplicationPathWithTrailingSlash & "Resources\Templates\AutomationOverview\Auto Overview Template.vsd"

        If SwFile.FileExists(strVisioTemplateFileName) = False Then
            strErr = "Unable to create Automation Overview: Cannot find template '" & strVisioTemplateFileName & "'"
        Else
            visDoc = Nothing
            strErr = GenerateAutoOverviewForTree(qtDevContainer, strVisioTemplateFileName, visDoc, VeltaLiaGlobals.Current.CurrentProject.ProjectName)
            If strErr <> String.Empty Then
                CloseUnsavedDocument(visDoc)
                SwForm.HourglassOff(Me)
                Return "Unable to create Automation Overview: " & strErr
            End If

            i = 1
            strDocVersionPath = qtDevContainer.FileManager.GetNodeManagedFile("Automation Overview.vsd", True)
            ' Tries the plain name first, then "(v 2)", "(v 3)" and so on. The search stops once
            ' "(v 201)" has been built.
            Do While SwFile.FileExists(strDocVersionPath)
                i = i + 1
                strDocVersionPath = qtDevContainer.FileManager.GetNodeManagedFile("Automation Overview (v " & i.ToString & ").vsd", True)
                If i > 200 Then
                    Exit Do
                End If
            Loop

            'Save doc
            strErr = SwVisioDocument.SaveAs(visDoc, strDocVersionPath, 0)
            If strErr <> String.Empty Then
                strErr = "Unable to save Automation Overview: " & strErr
                CloseUnsavedDocument(visDoc)
            Else
                SwForm.HourglassOff(Me)

                Call VeltaLiaMessageBox.ShowMessage("File saved with item '" & qtDevContainer.Name.Value & "' as '" & SwFile.FileSpecFileName(strDocVersionPath) & "'")

                qtDevContainer.FileManager.RefreshList()

                'Open the new file in Visio (up to user to close; no need for us to do it)
                Try
                    ' Wrapped so that a failure to show Visio does not turn a saved file into an
                    ' error.
                    Call SwVisioApplication.Maximize(visDoc.Application)
                Catch ex As Exception
                End Try
            End If
        End If

        SwForm.HourglassOff(Me)

        Return strErr
    End Function

    Private Sub CloseUnsavedDocument(ByVal visDoc As Visio.Document)
        If visDoc Is Nothing Then Return
        Try
            Dim visApplication As Visio.Application = visDoc.Application
            visDoc.Saved = True
            visApplication.Quit()
        Catch ex As Exception
        End Try
    End Sub

    Private Function GenerateAutoOverviewForTree(ByVal qtNode As VeltaLiaDeviceContainerNode, ByVal strVisioTemplateFileName As String, ByRef visDoc As Visio.Document, ByVal strProjectName As String) As String
        Dim strErr As String = String.Empty
        Dim masterDevice As VeltaLiaDeviceNode
        Dim fFirstTime As Boolean
        Dim params As GenerateAutoOverviewParameters

        params = New GenerateAutoOverviewParameters
        ' The constructor has already run NewPage with the default of 8, so HDeviceCount stays 8
        ' until the next NewPage, NewBusRow, NewBusSection or bus reset.
        params.HDeviceCountDefault = 13 'This almost fits on an 8.5x11 landscape sheet
        params.TitleBlockProjectName = strProjectName
        params.DeviceCaptionFormatString = cbxDeviceCaptionFormatString.Text

        If visDoc Is Nothing Then
            'Create a new Visio doc from the template
            Dim visApp As SwVisioApplication

            visApp = New SwVisioApplication(False, Nothing)
            visDoc = visApp.OpenDrawing(strVisioTemplateFileName, 2)

            If visDoc Is Nothing Then
                strErr = visApp.ErrorMessage
                GoTo Exit_Function
            End If

            'minimize visio (do not close)
            visApp.Minimize()

        End If

        'Cache the drop page
        Dim dropPg As Visio.Page
        ' This is captured before any pages are added, so it is the template's starting page,
        ' which is deleted once the generated pages exist.
        dropPg = visDoc.Application.ActivePage

        'Update status
        pbStatus.Value = 0
        pbStatus.Maximum = qtNode.GetChildNodeCount
        ' Lets the form repaint the reset progress bar before the long loop.
        SwForm.DoEvents()

        'Loop through every Master device of a tree
        fFirstTime = True

        For Each masterDevice In qtNode.GetChildDevices()
            SwProgressBar.IncrementValue(pbStatus)

            If masterDevice.HasChildDevices Then
                strErr = GenerateAutoOverviewForMasterDevice(masterDevice, visDoc, params)
                If strErr <> String.Empty Then
                    GoTo Exit_Function
                End If
            End If
        Next

        'Delete original page
        dropPg.Delete(0)

        'update the totals
        params.UpdateTotalPageCount(visDoc)

Exit_Function:
        Return strErr
    End Function

    ''' <summary>Generate Automation Overview for a Master Device Node (AKA Subsystem)</summary>
    ''' <returns>An error message in the case of a failure; an empty string return signifies success</returns>
    Function GenerateAutoOverviewForMasterDevice(ByVal master As VeltaLiaDeviceNode, ByRef visDoc As Visio.Document, ByVal params As GenerateAutoOverviewParameters) As String
        Dim strErr As String = String.Empty
        Dim strSectionTitle As String
        Dim pg As Visio.Page

        'Draw the Section Title
        strSectionTitle = master.Name.Value
        ' A master with an empty name gets no new page (unless no page exists yet) and keeps the
        ' previous section's title, page numbering and cursor.
        If strSectionTitle <> String.Empty OrElse params.TotalPageCount = 0 Then
            params.SectionTitle = strSectionTitle
            params.SectionPageCount = 0
            params.TitleBlockPageSystem = params.SectionTitle

            pg = params.NewPage(visDoc)
        End If

        'For each child bus of a master device with devices do the following:
        Dim bus As VeltaLiaBusNode
        For Each bus In master.GetChildBuses

            'Do children exist?
            If bus.GetChildDevices.Count > 0 Then
                'Yes, children exist

                'Print a bus header; if the resulting page has enough height for devices to fit below, continue
                Dim dblPgHeightUsed As Double = GenerateAutoOverviewForBusSectionHeight(bus, params)

                'If remaining pg height is less than 0.25 inches, print a new page before printing the bus header
                If params.Y < dblPgHeightUsed + 0.25 Then
                    ' Bus drawing uses the application's active page rather than this return
                    ' value, so it relies on the added page being the active one.
                    params.NewPage(visDoc)
                End If

                strErr = GenerateAutoOverviewForBus(bus, visDoc, params)
                If strErr <> String.Empty Then
                    GoTo Cleanup
                End If

                ' Lowers Y by YHeadingBottomMargin below the last row drawn, before the next
                ' header.
                params.NewBusSection()

            End If
        Next

        'For Each child bus of a master device with devices do the following:
        Dim deviceMaster As VeltaLiaDeviceNode
        ' Nested masters are drawn only after all of this master's buses, depth first, and each
        ' named one starts its own section.
        For Each bus In master.GetChildBuses

            For Each deviceMaster In bus.GetChildDevices
                If deviceMaster.HasChildDevices Then
                    strErr = GenerateAutoOverviewForMasterDevice(deviceMaster, visDoc, params)
                    If strErr <> String.Empty Then
                        GoTo Cleanup
                    End If
                End If
            Next
        Next

Cleanup:

        Return strErr
    End Function

    Function GenerateAutoOverviewForBusSectionHeight(ByVal bus As VeltaLiaBusNode, ByVal params As GenerateAutoOverviewParameters) As Double
        Dim dblYSubtrahendRunningTotal As Double = 0 'in inches
        Dim cBusHDeviceCountMax As Integer
        Dim i As Integer
        Dim dev As VeltaLiaDeviceNode

        'Leading heading spacing for heading to draw in
        dblYSubtrahendRunningTotal = dblYSubtrahendRunningTotal + params.YHeadingTopMargin

        ' This reads the live row limit, not HDeviceCountDefault.
        cBusHDeviceCountMax = params.HDeviceCount
        Dim lstDevices As List(Of VeltaLiaDeviceNode)
        lstDevices = bus.GetChildDevices.SortByProperty("PhysicalOrder")

        'For Every device in a bus do the following:
        Dim cHDeviceCount As Integer = 0
        ' YInterDevice is added only for rows closed by reaching the row limit before the last
        ' device. Row breaks caused by terminators in GenerateAutoOverviewForBus are not counted.
        ' Example: with a limit of 13, 30 devices give 1 + 2 × 1.5 = 4.0 in, and 26 devices give
        ' 2.5 in.
        For i = 0 To lstDevices.Count - 1
            dev = lstDevices(i)
            cHDeviceCount = cHDeviceCount + 1

            If i + 1 = lstDevices.Count Then
                'Is this the last dev of the bus?
                If i <> lstDevices.Count - 1 Then
                    dblYSubtrahendRunningTotal = dblYSubtrahendRunningTotal + params.YInterDevice
                    cHDeviceCount = 0
                End If

            ElseIf cHDeviceCount >= cBusHDeviceCountMax Then
                dblYSubtrahendRunningTotal = dblYSubtrahendRunningTotal + params.YInterDevice
                cHDeviceCount = 0

            End If
        Next

        'Return page height used
        Return dblYSubtrahendRunningTotal

    End Function

    Function GenerateAutoOverviewForBus(ByVal bus As VeltaLiaBusNode, ByRef visDoc As Visio.Document, ByVal params As GenerateAutoOverviewParameters) As String
        Dim strErr As String = String.Empty
        Dim i, cBusHDeviceCount As Integer
        Dim dev As VeltaLiaDeviceNode
        Dim eNext As Integer
        Dim iNext As Integer
        Dim devPrev As Visio.Shape
        Dim shape As Visio.Shape
        Dim shapeCaption As Visio.Shape
        Dim fSkipPage As Boolean
        Dim strShapeName As String
        Dim fHasTerminator As Boolean
        Dim pg As Visio.Page

        'Set the bus label for generation
        params.BusLabel = bus.BusType.Description

        'Reset the max devices-per-row for the bus
        params.HDeviceCount = params.HDeviceCountDefault

        'Capture the current page for drawing of shapes
        pg = visDoc.Application.ActivePage

        'Create bus text
        shape = pg.DrawRectangle(params.X - 0.3, params.Y, params.X + 8, params.Y - 1)

        'Update the Y value to the top of the bus text minus a margin
        params.Y = params.Y - params.YHeadingTopMargin

        SwVisioShape.SetTextOnlyShape(shape)

        Dim strBusText As String = bus.ParentDevice.Name.Value & " - " & bus.Name.Value

        If bus.IsBacnetBus Then
            ' The network number is shown only when it is above zero, e.g. "Panel 1 - Bus 2
            ' [BACnet Network # 5]".
            If bus.CastToBacnetBus.BacnetNetworkNumber.Value > 0 Then
                strBusText = strBusText & "   [BACnet Network # " & bus.CastToBacnetBus.BacnetNetworkNumber.Value & "]"
            End If
        End If

        SwVisioShape.SetText(shape, strBusText)
        SwVisioShape.SetFontSize(shape, 18)
        SwVisioShape.SetTextHorizontalAlignment(shape, HorizontalAlignment.Left)
        SwVisioShape.SetTextVerticalAlignment(shape, VerticalAlignment.Top)

        'Init vars
        cBusHDeviceCount = 0
        iNext = 1
        eNext = 0
        devPrev = Nothing
        Dim lstDevices As List(Of VeltaLiaDeviceNode)

        lstDevices = bus.GetChildDevices.SortByProperty("PhysicalOrder")
        'For Every device in a bus do the following:
        For i = 0 To lstDevices.Count - 1
            dev = lstDevices(i)

            fSkipPage = False

            'get device type/shape name from the device's part number
            strShapeName = PartNumberToShapeName(dev.PartNumber.Value)
            If strShapeName = String.Empty Then
                'not found; set flag to use the generic shape
                fSkipPage = True
            End If

            'Generate the shape if it was found; 
            Dim keyShape As Visio.Shape = Nothing
            Dim autoShape As SwVisioShape = Nothing

            If Not fSkipPage Then
                Try
                    ' Documents(name) looks up a stencil that is already open. If the stencil or
                    ' the master is missing, the catch falls back to the generic shape.
                    keyShape = pg.Drop(visDoc.Application.Documents("Automation Overview_Ixvoto.vss").Masters.ItemU(strShapeName), params.X, params.Y)
                    autoShape = New SwVisioShape(keyShape)
                    autoShape.SetCellStringValue("Prop.P15", dev.Name.Value)
                Catch ex As Exception
                    'not found; set flag to use the generic shape
                    fSkipPage = True
                End Try
            End If

            If fSkipPage Then
                'If the keyshape is not found it may be a generic shape - try it!
                Try
                    keyShape = pg.Drop(visDoc.Application.Documents("PM DS Shapes.vss").Masters.ItemU("Auto Overview Generic"), params.X, params.Y)
                    autoShape = New SwVisioShape(keyShape)
                    autoShape.SetCellStringValue("Prop.P15", dev.Name.Value)
                    autoShape.SetCellStringValue("Prop.PartNumberDisplay", dev.PartNumber.Value)
                Catch ex As Exception
                    strErr = "Unable to drop generic Auto Overview shape (was looking for '" & strShapeName & "'): " & ex.Message
                    ' A failed generic drop stops the rest of this bus. Through GoTo Cleanup in
                    ' the caller, it also stops that master's remaining buses and nested masters.
                    Exit For
                End Try
            End If

            'Create the text label
            shapeCaption = pg.DrawRectangle(autoShape.Left - 0.075, autoShape.Bottom - 0.075, autoShape.Right + 0.075, autoShape.Bottom - 0.35)
            Dim dvCaption As New SwVisioShape(shapeCaption)
            SwVisioShape.SetTextOnlyShape(shapeCaption)

            Dim strCaption As String = FormatDeviceCaption(dev, params.DeviceCaptionFormatString)

            strCaption = strCaption.Replace("-", "‑") 'hyphens don't break lines correctly; use a non-breaking hyphen
            SwVisioShape.SetText(shapeCaption, strCaption)

            dvCaption.SetFontSize(6)
            SwVisioShape.SetTextVerticalAlignment(shapeCaption, VerticalAlignment.Top)
            SwVisioShape.SetTextLineSpacing(shapeCaption, 100)
            dvCaption.SetTextMargins(0)

            'Glue connector if devPrev is not nothing
            Dim strTerminatorName As String
            If devPrev IsNot Nothing Then
                Dim shapeConnector As Visio.Shape
                Dim jBegin As Short, jEnd As Short
                ' The drop position does not matter; gluing both ends places the connector between
                ' the two devices.
                shapeConnector = pg.Drop(visDoc.Application.Documents("Automation Overview_Ixvoto.vss").Masters.ItemU("Bus Connector"), params.X, params.Y)
                ' eNext picks the connection point pair for the connector from the previous
                ' device: 0 gives begin 1/end 0, 1 gives 1/1, 2 gives 0/1, 3 gives 0/0. Values 1
                ' and 3 are used only for the first connector of a row after a full row turns the
                ' chain.
                jBegin = SwInteger.IIf(eNext = 0 Or eNext = 1, 1, 0)
                jEnd = SwInteger.IIf(eNext = 1 Or eNext = 2, 1, 0)

                shapeConnector.CellsU("BeginX").GlueTo(devPrev.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, jBegin, Visio.VisCellIndices.visX))
                shapeConnector.CellsU("EndX").GlueTo(keyShape.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, jEnd, Visio.VisCellIndices.visX))
                SwVisioShape.SetCellStringValue(shapeConnector, "User.BusName", params.BusLabel)
            End If

            'Determine if the shape has a terminator or considered the terminator for the bus
            fHasTerminator = dev.HasTerminator.Value
            strTerminatorName = "Terminator"
            If fHasTerminator Then
                Dim shpHBusTerminator As Visio.Shape

                'Manually place the "Terminator" shape
                shpHBusTerminator = pg.Drop(visDoc.Application.Documents("PM DS Shapes.vss").Masters.ItemU("Terminator"), params.X + params.XInterDevice / 2 * iNext, params.Y + 0.425)

                SwVisioShape.SetCellStringValue(shpHBusTerminator, "Prop.TerminatorText", strTerminatorName)

                Dim shpConn As Visio.Shape
                Dim jBegin As Short, jEnd As Short
                ' These coordinates only create the line; gluing both ends below moves it onto the
                ' device and the terminator.
                shpConn = pg.DrawLine(1, 1, 2, 2)
                shpConn.CellsSRC(1, 2, 0).FormulaU = "0.24 pt"
                jBegin = SwInteger.IIf(iNext = 1, 1, 0)
                jEnd = 1 - jBegin
                shpConn.CellsU("BeginX").GlueTo(keyShape.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, jBegin, Visio.VisCellIndices.visX))
                shpConn.CellsU("EndX").GlueTo(shpHBusTerminator.CellsSRC(Visio.VisSectionIndices.visSectionConnectionPts, jEnd, Visio.VisCellIndices.visX))

            End If

            'Update the X/Y values and row/column counter 
            cBusHDeviceCount = cBusHDeviceCount + 1

            'Advance X in the current row direction
            params.X = params.X + params.XInterDevice * iNext
            ' A terminator ends the chain. Unless it is the last device, the next one starts a
            ' fresh left-to-right row at XStart with the default row limit, and no connector is
            ' drawn to it. This is checked before the row limit, so a terminator on a full row
            ' does not also reverse direction.
            If fHasTerminator Then
                'This device provides the terminator: meaning, the next device starts in a new row.
                If i <> lstDevices.Count - 1 Then
                    params.NewBusRow()
                    iNext = 1
                    'change the prev/next bus connector
                    eNext = 0
                    cBusHDeviceCount = 0
                End If

            ElseIf cBusHDeviceCount >= params.HDeviceCount Then
                'The row is full: the next device starts in a new row
                'and toggles which bus connector to use 
                params.Y = params.Y - params.YInterDevice
                ' Reversing direction makes rows alternate left-to-right and right-to-left, so
                ' each row joins the previous one at the turn.
                iNext = -iNext
                eNext = (eNext + 1) Mod 4
                cBusHDeviceCount = 0

            Else
                'Neither the terminator nor the end of the row, we assume it's a middle object
                Select Case eNext
                    Case 1, 3
                        eNext = (eNext + 1) Mod 4
                End Select
            End If

            If fHasTerminator Then
                'Reset the devPrev to nothing so the next device doesn't try to connect to this device
                devPrev = Nothing
            Else
                'No terminator: the next device connects to this one
                devPrev = keyShape
            End If

        Next i

        Return strErr
    End Function


    Function PartNumberToShapeName(ByVal strPartNumber As String) As String

        ' The prefix test is case-sensitive. The master name is the part number without hyphens,
        ' e.g. "MN-AB-1" becomes "MNAB1".
        If strPartNumber.StartsWith("MN") Then
            'Most devices
            Return strPartNumber.Replace("-", "")
        End If

        Select Case strPartNumber
            Case "MZ2A-101"
                Return "MZII"
            Case Else
                'An empty name makes the caller drop the generic shape instead
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Tokens whose property the node lacks stay in the text as typed. Replacements run in order
    ''' over the growing string, so token text inside a substituted value is replaced too. Example:
    ''' "%d%%br%%ls%" with Description "AHU-1" and LocationServed "Roof" gives "AHU-1", a line
    ''' break, then "Roof".
    ''' </summary>
    Function FormatDeviceCaption(ByVal dev As VeltaLiaDeviceNode, ByVal strFormatString As String) As String
        Dim strFormatKeys(,) As String = {{"%n%", "Name"}, _
                                {"%d%", "Description"}, _
                                {"%ls%", "LocationServed"}, _
                                {"%li%", "LocationInstalled"}}
        Dim i As Integer
        Dim prop As VeltaLiaNodeProperty
        Dim strFmtKey As String
        Dim strFmtVal As String
        Dim strSwap As String

        strSwap = strFormatString
        For i = 0 To strFormatKeys.GetUpperBound(0)
            strFmtKey = strFormatKeys(i, 0)
            strFmtVal = strFormatKeys(i, 1)
            prop = dev.NodeProperties.FindPropertyByName(strFmtVal)
            If prop IsNot Nothing Then
                strSwap = strSwap.Replace(strFmtKey, prop.PropertyValue.ToString)
            End If
        Next i

        strSwap = strSwap.Replace("%da%", dev.DeviceAddressDisplay)

        strSwap = strSwap.Replace("%br%", vbCrLf)

        Return strSwap
    End Function

End Class
