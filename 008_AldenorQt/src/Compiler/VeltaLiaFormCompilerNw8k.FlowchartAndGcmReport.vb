' Builds two tabs of the compiler form. The first is a flowchart that links source devices (the
' single signal system and GCM, BCM or VCM devices) by arrows to Niagara destination devices. The
' second is a GCM exception report written into one shared worksheet. LoadFlowchart lays out
' labels in two columns and rebuilds the arrows from each source's stored PmGenDestinationUncNames
' string. Every later change to FlowchartLinks, whether by clicks, auto-linking or the Delete key,
' must be followed by FlowchartUpdateLinksInSourceDevices so the stored string and
' PmGenDestinationUncs match the drawn links. The report loop passes one worksheet reference and
' row counter through RunGcmExceptionReport for each checked device, and only the last call
' finishes the workbook.
Imports Aldenor.IO.SwDir
Imports Aldenor.IO.SwFile
Imports Aldenor.Types.SwString
Imports Aldenor.Types.SwInteger
Imports Aldenor.Types.SwColor
Imports Aldenor.Office.Word.Document
Imports Aldenor.Office.Word.Find
Imports Aldenor.Office.SwExcel.Workbook
Imports Aldenor.Office.SwExcel.Worksheet
Imports Aldenor.Office.SwExcel.Range
Imports Aldenor.Office.SwExcel.Cell
Imports Aldenor.Office.SwExcel.NamedRange
Imports SwShapeDrawing
Imports Aldenor.Windows.Forms.SwCommandButton
Imports Aldenor.Windows.Forms.SwTabControl
Imports Aldenor.Windows.Forms.SwGroupControl
Imports Aldenor.Windows.Forms.SwCheckBox
Imports Aldenor.Windows.Forms.SwForm
Imports Aldenor.Windows.Forms.SwMultiSelect
Imports Aldenor.Windows.Forms.SwTreeControl
Imports Aldenor.Windows.Forms.SwTree
Imports Aldenor.Windows.Forms.SwTextBox
Imports Aldenor.Windows.Forms.SwProgressBar
Imports Aldenor.SecureCipher.Rijndael
Imports Aldenor.Office.SwExcel.Application
Imports Aldenor.Office.Word.Application
Imports Aldenor.Office.SwOutlook
Imports Aldenor.CrossProject.SwReferenceLinks
Imports Aldenor.CrossProject.SwReferenceLinks.SwReferenceLink
Imports Aldenor.Crypt
Imports Aldenor.Dialogs
Imports Aldenor.FileFolder
Imports Aldenor.Collections
Imports Aldenor.Qt.SwAQtRtn
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Templates
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Signal
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks.AsdLogicBlocks
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.GraphicsLibrary
Imports Aldenor.Qt.Node.LogicLibrary
Imports Microsoft.Office.Interop.Excel

Namespace Compiler
    Partial Public Class VeltaLiaFormCompilerNw8k : Inherits Form

#Region "Nested Types"
        ''' <summary>
        ''' Settings for one project template; ToString returns TemplateName, so a list or combo box
        ''' holding these objects shows the template name.
        ''' </summary>
        Public Class ConvertProjectTemplate
            Public TemplateName As String = String.Empty
            Public TemplateLocalFilePathWithTrailingSlash As String = String.Empty
            Public UncTemplateXmlFileName As String = String.Empty
            Public EsTemplateXmlFileName As String = String.Empty
            Public EsStationFilesFolderName As String = String.Empty
            Public EsStationRelativePathForImages As String = String.Empty
            Public EsStationGxPageRelativeSwid As String = String.Empty
            Public EsStationLogicContainerName As String = String.Empty

            Public Overrides Function ToString() As String
                Return Me.TemplateName
            End Function
            ''' <summary>
            ''' Reads "Project Template.ini" from the template's own folder under
            ''' Nw8kProjectTemplatesPath(True); for a template named "Basic" that is the templates
            ''' path followed by "Basic\Project Template.ini". Every value comes from the
            ''' NiagaraStations section, defaults to an empty string when missing and is trimmed, so
            ''' blank keys and absent keys both end up empty.
            ''' </summary>
            Public Sub LoadFromIniFile(ByVal strTemplateName As String)
                Dim fIni As New Aldenor.IO.SwIniFile(VeltaLiaGlobals.Current.Nw8kProjectTemplatesPath(True) & strTemplateName & "\Project Template.ini")
                Me.TemplateName = strTemplateName
                ' Built from the same root as the ini path, with a trailing backslash so file
                ' names can be appended directly.
                Me.TemplateLocalFilePathWithTrailingSlash = VeltaLiaGlobals.Current.Nw8kProjectTemplatesPath(True) & strTemplateName & "\"
                Me.UncTemplateXmlFileName = fIni.ReadEntry("NiagaraStations", "UncTemplateXmlFileName", "", False).Trim
                Me.EsTemplateXmlFileName = fIni.ReadEntry("NiagaraStations", "EsTemplateXmlFileName", "", False).Trim
                Me.EsStationFilesFolderName = fIni.ReadEntry("NiagaraStations", "EsStationFilesFolderName", "", False).Trim
                Me.EsStationRelativePathForImages = fIni.ReadEntry("NiagaraStations", "EsStationRelativePathForImages", "", False).Trim
                Me.EsStationGxPageRelativeSwid = fIni.ReadEntry("NiagaraStations", "EsStationGxPageRelativeSwid", "", False).Trim
                Me.EsStationLogicContainerName = fIni.ReadEntry("NiagaraStations", "EsStationLogicContainerName", "", False).Trim
            End Sub
        End Class
        Public Class ConvertProjectTableDefinition
            Public WorkbookFileName As String = String.Empty
            Public WorksheetName As String = String.Empty
            Public Sub New(ByVal strWorkbookFileName As String, ByVal strWorksheetName As String)
                Me.WorkbookFileName = strWorkbookFileName
                Me.WorksheetName = strWorksheetName
            End Sub
            ''' <summary>
            ''' Joins whatever FileSpecFileName returns for the workbook with the sheet name in
            ''' brackets; if that returns "Points" and the sheet is "Sheet1", the result is
            ''' "Points.[Sheet1]".
            ''' </summary>
            Public Function DisplayName() As String
                Return FileSpecFileName(Me.WorkbookFileName) & ".[" & Me.WorksheetName & "]"
            End Function
        End Class
        Public Class ConvertProjectTableDefinitionList : Inherits List(Of ConvertProjectTableDefinition)
        End Class
        Public Class ConvertProjectNiagaraDevice
            Public NiagaraDevice As VeltaLiaNiagaraDeviceNode
            Public Sub New(ByVal qtNiagaraDevice As VeltaLiaNiagaraDeviceNode)
                Me.NiagaraDevice = qtNiagaraDevice
            End Sub
        End Class
        Public Class ConvertProjectNiagaraDeviceList : Inherits List(Of ConvertProjectNiagaraDevice)
        End Class
        Partial Public Class ConvertProjectGcm
            Public GcmDevice As VeltaLiaGcmDeviceNode
            Public GcmNumber As Integer
        End Class
#End Region

#Region "Flowchart Tab"
#Region "Flowchart tab functions"
        ''' <summary>
        ''' Rebuilds each source's destination record purely from FlowchartLinks. Every source is
        ''' cleared first, so a source with no remaining link ends with an empty string and an empty
        ''' list. Each link appends "Name:QTNID|" to its source's string; two links to UNC1 (id 17)
        ''' and UNC2 (id 18) give "UNC1:17|UNC2:18|", in the order the links sit in FlowchartLinks.
        ''' LoadFlowchart parses this same format back.
        ''' </summary>
        Public Sub FlowchartUpdateLinksInSourceDevices()
            Dim qtDevice As VeltaLiaDeviceNode
            For Each qtDevice In FlowchartSourceDeviceList
                qtDevice.PmGenDestinationUncNames.Value = String.Empty
                qtDevice.PmGenDestinationUncs.Clear()
            Next

            Dim qtLink As FlowchartLink
            For Each qtLink In FlowchartLinks
                Dim strDestDeviceValue As String = qtLink.DestDevice.Name.Value & ":" & qtLink.DestDevice.QTNID.Value.ToString() & "|"
                qtLink.SourceDevice.PmGenDestinationUncNames.Value &= strDestDeviceValue
                qtLink.SourceDevice.PmGenDestinationUncs.Add(qtLink.DestDevice.CastToNiagaraDevice())
            Next
        End Sub
        ''' <summary>
        ''' Returns an empty string on success or an error message otherwise. With more than one
        ''' signal system it returns the message after the flowchart has already been cleared and
        ''' the placeholder hidden, so the panel is left empty.
        ''' </summary>
        Private Function LoadFlowchart() As String
            Dim strRtn As String = String.Empty
            FlowchartClear()
            ' Both columns start at the placeholder label's position, and destinations sit 190
            ' pixels to the right of sources. Each column's top value moves down as labels are
            ' added to it.
            intSourceLeft = lblFlowchartPlaceholder.Left
            intDestLeft = intSourceLeft + 190
            intSourceTop = lblFlowchartPlaceholder.Top
            intDestTop = intSourceTop
            lblFlowchartPlaceholder.Visible = False
            Dim qtDevList As VeltaLiaDeviceList = PmcContainer.GetDescendentDevices(False)
            Dim qtSignalDevList As VeltaLiaDeviceList = qtDevList.FindDevicesByType(GetType(VeltaLiaSignalSystemNode), True, Nothing)
            If qtSignalDevList.Count > 1 Then
                strRtn = "There can only be one SIGNAL system in the conversion project (found " & qtSignalDevList.Count.ToString & ")"
            Else
                ' A single signal system becomes the first source, ahead of the GCM devices,
                ' except in GcmsOnly projects where it is left out.
                If qtSignalDevList.Count = 1 AndAlso PmcContainer.PmcProjectType.Value <> VeltaLiaPmcProjectType.GcmsOnly Then
                    FlowchartAddSignal(qtSignalDevList(0))
                End If
                Dim qtGcmDevList As VeltaLiaDeviceList = qtDevList.FindDevicesByType(GetType(VeltaLiaGcmDeviceNode), True, Nothing)
                Dim qtGcm As VeltaLiaGcmDeviceNode
                For Each qtGcm In qtGcmDevList
                    Select Case qtGcm.GcmDeviceType.Value
                        ' Only GCM, BCM and VCM types become sources.
                        ' PopulateGcmReportDeviceList uses the same filter.
                        Case VeltaLiaGcmDeviceType.GCM, VeltaLiaGcmDeviceType.BCM, VeltaLiaGcmDeviceType.VCM
                            FlowchartAddSourceDevice(qtGcm)
                    End Select
                Next
                Dim qtES_List As VeltaLiaDeviceList = qtDevList.FindDevicesByType(GetType(VeltaLiaNiagaraDeviceNode), True, Nothing)
                Dim qtES As VeltaLiaNiagaraDeviceNode
                For Each qtES In qtES_List
                    ' Destinations of type ES are added only in Full projects; every other Niagara
                    ' device type is always added.
                    Select Case qtES.NiagaraDeviceType.Value
                        Case VeltaLiaNiagaraDeviceType.ES
                            If PmcContainer.PmcProjectType.Value <> VeltaLiaPmcProjectType.Full Then Continue For
                    End Select
                    FlowchartAddDestDevice(qtES)
                Next
                Dim qtDev As VeltaLiaDeviceNode
                Dim strDestUncNames As String
                Dim strDestUncS() As String
                ' Restores saved links by splitting each source's string on "|" and each entry on
                ' ":". The entry "UNC2:18" gives name UNC2 and id 18, and an id that does not
                ' parse becomes 0.
                For Each qtDev In FlowchartSourceDeviceList
                    strDestUncNames = qtDev.PmGenDestinationUncNames.Value
                    strDestUncS = strDestUncNames.Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
                    For Each strDestDeviceInfo As String In strDestUncS
                        Dim strDestDeviceInfoS() As String = strDestDeviceInfo.Split(New Char() {":"c}, StringSplitOptions.RemoveEmptyEntries)
                        Dim strDestDeviceName As String = strDestDeviceInfoS(0)
                        Dim intQtnid As Integer = Aldenor.Types.SwInteger.Parse(strDestDeviceInfoS(1), 0, "")
                        ' The name is tried first, and the QTNID only when no destination has that
                        ' name; entries matching neither are skipped.
                        Dim qtDevDest As VeltaLiaDeviceNode = FlowchartDestDeviceList.FindDeviceByName(strDestDeviceName, False, False)
                        If qtDevDest Is Nothing Then qtDevDest = FlowchartDestDeviceList.FindDeviceByQtnid(intQtnid)
                        If qtDevDest IsNot Nothing Then FlowchartCreateLink(qtDev, qtDevDest)
                    Next
                Next
                ' Rewrites the stored strings from the links actually restored, so entries whose
                ' destination was not found drop out of the saved value.
                FlowchartUpdateLinksInSourceDevices()
            End If
            Return strRtn
        End Function
        Private Sub FlowchartAddSignal(ByVal dev As VeltaLiaDeviceNode)
            FlowchartAddSourceDevice(dev)
        End Sub
        Private Sub FlowchartAddSourceDevice(ByVal dev As VeltaLiaDeviceNode)
            Dim ctrl As Label = FlowchartAddDevice(dev, FlowchartSourceDeviceList, intSourceLeft, intSourceTop)
            FlowchartInitializeSourceLabel(ctrl)
        End Sub
        Private Sub FlowchartAddDestDevice(ByVal dev As VeltaLiaDeviceNode)
            Dim ctrl As Label = FlowchartAddDevice(dev, FlowchartDestDeviceList, intDestLeft, intDestTop)
            FlowchartInitializeDestLabel(ctrl)
        End Sub
        ''' <summary>
        ''' Adds the device to the given list and places a fixed-size label for it at intLeft and
        ''' intTop. Because intTop is ByRef, the caller's column position advances by one label
        ''' height plus the vertical spacing; with height 30 and spacing 10, labels land at tops 0,
        ''' 40 and 80. The label's Tag and the device's PmGenFormControl point at each other, which
        ''' the click handlers and FlowchartCreateLink use to move between label and device.
        ''' </summary>
        Private Function FlowchartAddDevice(ByVal dev As VeltaLiaDeviceNode, ByVal listDevices As VeltaLiaDeviceList, ByVal intLeft As Integer, ByRef intTop As Integer) As Label
            listDevices.Add(dev)
            Dim lbl As New Label
            lbl.Text = dev.Name.Value
            lbl.Width = intFlowchartControlWidth
            lbl.Height = intFlowchartControlHeight
            lbl.Left = intLeft
            lbl.Top = intTop
            lbl.TextAlign = ContentAlignment.MiddleCenter
            lbl.BorderStyle = BorderStyle.FixedSingle
            Me.pnlFlowchart.Controls.Add(lbl)
            intTop += intFlowchartControlHeight + intFlowchartControlVerticalSpacing
            lbl.Tag = dev
            dev.PmGenFormControl = lbl
            Return lbl
        End Function
        Private Sub InitializeTextbox(ByVal txt As TextBox)
            txt.Enabled = True
            txt.ReadOnly = True
            txt.BackColor = Color.BlanchedAlmond
            txt.Cursor = Cursors.Default
        End Sub
        Private Sub InitializeLabel(ByVal lbl As Label)
            lbl.Enabled = True
            lbl.BackColor = Color.BlanchedAlmond
            lbl.Cursor = Cursors.Default
        End Sub
        Private Sub FlowchartInitializeSourceLabel(ByVal lbl As Label)
            InitializeLabel(lbl)
            AddHandler lbl.MouseEnter, AddressOf ctrlFlowchartSource_MouseEnter
            AddHandler lbl.MouseLeave, AddressOf ctrlFlowchartSource_MouseLeave
            AddHandler lbl.MouseClick, AddressOf ctrlFlowchartSource_MouseClick
        End Sub
        Private Sub FlowchartInitializeDestLabel(ByVal lbl As Label)
            InitializeLabel(lbl)
            AddHandler lbl.MouseEnter, AddressOf ctrlFlowchartDest_MouseEnter
            AddHandler lbl.MouseLeave, AddressOf ctrlFlowchartDest_MouseLeave
            AddHandler lbl.MouseClick, AddressOf ctrlFlowchartDest_MouseClick
        End Sub
        ''' <summary>
        ''' Runs after every click, but a link is made only once both a source and a destination are
        ''' selected. Both selections are then cleared so the next pair starts fresh.
        ''' </summary>
        Private Sub FlowchartLinkSelectedDevices()
            If FlowchartSelectedSource IsNot Nothing AndAlso FlowchartSelectedDest IsNot Nothing Then
                Dim qtDevSource As VeltaLiaDeviceNode = FlowchartSelectedSource.Tag
                Dim qtDevDest As VeltaLiaDeviceNode = FlowchartSelectedDest.Tag
                FlowchartCreateLink(qtDevSource, qtDevDest)
                FlowchartSelectedSource = Nothing
                FlowchartSelectedDest = Nothing
                FlowchartUpdateLinksInSourceDevices()
            End If
        End Sub
        ''' <summary>
        ''' Does nothing if either device is missing. A pair already in FlowchartLinks gets no
        ''' second arrow, but both labels are still set back to the normal colour, which is what
        ''' removes the light blue selection highlight.
        ''' </summary>
        Private Sub FlowchartCreateLink(ByVal qtDevSource As VeltaLiaDeviceNode, ByVal qtDevDest As VeltaLiaDeviceNode)
            If qtDevSource Is Nothing OrElse qtDevDest Is Nothing Then Exit Sub
            Dim ctrlSource As Control = qtDevSource.PmGenFormControl
            Dim ctrlDest As Control = qtDevDest.PmGenFormControl
            If FlowchartLinks.FindLink(qtDevSource, qtDevDest) Is Nothing Then
                Dim intStartX As Integer
                Dim intStartY As Integer
                Dim intEndX As Integer
                Dim intEndY As Integer
                ' Coordinates are relative to shpContainer: the arrow runs from the middle of the
                ' source label's right edge to the middle of the destination label's left edge. A
                ' source with Right 300, Top 100 and Height 30, in a container at Left 20, Top 10,
                ' starts at (280, 105).
                intStartX = ctrlSource.Right - shpContainer.Left
                intStartY = ctrlSource.Top + (ctrlSource.Height \ 2) - shpContainer.Top
                intEndX = ctrlDest.Left - shpContainer.Left
                intEndY = ctrlDest.Top + (ctrlDest.Height \ 2) - shpContainer.Top
                Dim cs As CompoundShape = DrawArrow(shpContainer, intStartX, intStartY, intEndX, intEndY, 0.55, 6)
                ' Only the first shape of the arrow gets the Delete handler. The link is stored on
                ' the compound shape's Tag so lineArrow_KeyDown can find it from there.
                AddHandler cs(0).KeyDown, AddressOf lineArrow_KeyDown
                Dim qtLink As New FlowchartLink
                qtLink.SourceDevice = qtDevSource
                qtLink.DestDevice = qtDevDest
                qtLink.Arrow = cs
                cs.Tag = qtLink
                FlowchartLinks.Add(qtLink)
            End If
            ctrlSource.BackColor = Color.BlanchedAlmond
            ctrlDest.BackColor = Color.BlanchedAlmond
        End Sub
        ''' <summary>
        ''' Hovering turns a label yellow and leaving restores it, but the currently selected label
        ''' is skipped so that it keeps its light blue selection colour.
        ''' </summary>
        Private Sub ctrlFlowchartSource_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim ctrl As Control = sender
            If ctrl Is FlowchartSelectedSource Then Exit Sub
            ctrl.BackColor = Color.Yellow
        End Sub
        Private Sub ctrlFlowchartSource_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim ctrl As Control = sender
            If ctrl Is FlowchartSelectedSource Then Exit Sub
            ctrl.BackColor = Color.BlanchedAlmond
        End Sub
        ''' <summary>
        ''' Clicking the source that is already selected does nothing. Clicking a different one
        ''' moves the selection, restoring the previous label's colour first.
        ''' </summary>
        Private Sub ctrlFlowchartSource_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim ctrl As Control = sender
            If ctrl Is FlowchartSelectedSource Then Exit Sub
            If FlowchartSelectedSource IsNot Nothing Then FlowchartSelectedSource.BackColor = Color.BlanchedAlmond
            ctrl.BackColor = Color.LightBlue
            FlowchartSelectedSource = ctrl
            FlowchartLinkSelectedDevices()
        End Sub
        Private Sub ctrlFlowchartDest_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim ctrl As Control = sender
            If ctrl Is FlowchartSelectedDest Then Exit Sub
            ctrl.BackColor = Color.Yellow
        End Sub
        Private Sub ctrlFlowchartDest_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim ctrl As Control = sender
            If ctrl Is FlowchartSelectedDest Then Exit Sub
            ctrl.BackColor = Color.BlanchedAlmond
        End Sub
        ''' <summary>
        ''' Mirrors the source click handler for the destination column; whichever of the two clicks
        ''' completes a pair triggers the link.
        ''' </summary>
        Private Sub ctrlFlowchartDest_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim ctrl As Control = sender
            If ctrl Is FlowchartSelectedDest Then Exit Sub
            If FlowchartSelectedDest IsNot Nothing Then FlowchartSelectedDest.BackColor = Color.BlanchedAlmond
            ctrl.BackColor = Color.LightBlue
            FlowchartSelectedDest = ctrl
            FlowchartLinkSelectedDevices()
        End Sub
        ''' <summary>
        ''' Delete removes the arrow's shapes and its link, then rewrites the sources' stored
        ''' destinations. The pressed shape's Tag must hold the CompoundShape, whose own Tag holds
        ''' the link set in FlowchartCreateLink.
        ''' </summary>
        Private Sub lineArrow_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            If e.KeyCode = Keys.Delete Then
                Dim shptb As Microsoft.VisualBasic.PowerPacks.Shape = sender
                Dim cs As CompoundShape = shptb.Tag
                Dim qtLink As FlowchartLink = cs.Tag
                qtLink.Arrow.DeleteShapes()
                FlowchartLinks.Remove(qtLink)
                FlowchartUpdateLinksInSourceDevices()
                Me.Refresh()
            End If
        End Sub
#End Region
        Private Sub btnFlowchartClearLinks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlowchartClearLinks.Click
            ' Confirmation is asked only when more than one link exists; with zero or one link,
            ' the links are cleared at once.
            If FlowchartLinks.Count > 1 Then
                If VeltaLiaMessageBox.ShowConfirmMessage("Are you sure you want to clear the Flowchart Links?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
            End If
            FlowchartClearLinks()
        End Sub
        ''' <summary>
        ''' Pairs sources and destinations by position, which follows the order LoadFlowchart added
        ''' them (signal system first, then GCM devices as found), so the two counts must match.
        ''' Existing links are kept, and pairs that are already linked are not duplicated.
        ''' </summary>
        Private Sub btnFlowchartAutoLinkByOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlowchartAutoLinkByOrder.Click
            If FlowchartSourceDeviceList.Count <> FlowchartDestDeviceList.Count Then
                VeltaLiaMessageBox.ShowMessage("There are different numbers of Source and Destination Devices.  Try Auto Linking by Number.")
                Exit Sub
            End If
            Dim qtDevSource As VeltaLiaDeviceNode
            Dim qtDevDest As VeltaLiaDeviceNode
            For intIndex As Integer = 0 To FlowchartSourceDeviceList.Count - 1
                qtDevSource = FlowchartSourceDeviceList(intIndex)
                qtDevDest = FlowchartDestDeviceList(intIndex)
                FlowchartCreateLink(qtDevSource, qtDevDest)
            Next
            FlowchartUpdateLinksInSourceDevices()
        End Sub
        ''' <summary>
        ''' For each source whose parsed number is above zero, links every destination whose parsed
        ''' number is equal. A source can therefore get several links: a source numbered 2 is linked
        ''' to both of two destinations that parse as 2. The parsed prefixes are not compared, and
        ''' existing links stay.
        ''' </summary>
        Private Sub btnFlowchartAutoLinkByNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlowchartAutoLinkByNumber.Click
            Dim boolLinks As Boolean
            Dim qtDevSource As VeltaLiaDeviceNode
            Dim qtDevDest As VeltaLiaDeviceNode
            Dim intNumberSource As Integer
            Dim intNumberDest As Integer
            Dim strPrefix As String
            For Each qtDevSource In FlowchartSourceDeviceList
                intNumberSource = 0
                strPrefix = String.Empty
                Call StrParsePrefixAndIndex(qtDevSource.DeviceName, strPrefix, intNumberSource)
                If intNumberSource > 0 Then
                    For Each qtDevDest In FlowchartDestDeviceList
                        intNumberDest = 0
                        strPrefix = String.Empty
                        Call StrParsePrefixAndIndex(qtDevDest.DeviceName, strPrefix, intNumberDest)
                        If intNumberSource = intNumberDest Then
                            FlowchartCreateLink(qtDevSource, qtDevDest)
                            boolLinks = True
                        End If
                    Next
                End If
            Next
            ' When nothing matched, the stored destinations are left untouched.
            If boolLinks = False Then
                VeltaLiaMessageBox.ShowMessage("There were no matches where the numeric suffix of the GCM was the same as a UNC (e.g. GCM02 and UNC2).")
                Exit Sub
            End If
            FlowchartUpdateLinksInSourceDevices()
        End Sub
#End Region

#Region "GCM Report Tab"
#Region "GCM Report functions"
        ''' <summary>
        ''' Each device is added as the list item itself, so the report loop can use the checked
        ''' items directly as VeltaLiaGcmDeviceNode. The list ends fully checked by calling the
        ''' Select All handler, which ignores its arguments.
        ''' </summary>
        Private Sub PopulateGcmReportDeviceList()
            '
            ' populate lbxGcmReportDevices with a list of GCMs that can create reports
            '
            lbxGcmReportDevices.Items.Clear()

            Dim qtDevListAll As VeltaLiaDeviceList = PmcContainer.GetDescendentDevices(False)
            Dim qtDevList As VeltaLiaDeviceList = qtDevListAll.FindDevicesByType(GetType(VeltaLiaGcmDeviceNode), True, Nothing)
            Dim qtGcm As VeltaLiaGcmDeviceNode
            For Each qtGcm In qtDevList
                Select Case qtGcm.GcmDeviceType.Value
                    Case VeltaLiaGcmDeviceType.GCM, VeltaLiaGcmDeviceType.BCM, VeltaLiaGcmDeviceType.VCM
                        lbxGcmReportDevices.Items.Add(qtGcm)
                End Select
            Next
            btnGcmReportSelectAll_Click(Nothing, Nothing)
        End Sub
        Private Sub btnGcmReportSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGcmReportSelectAll.Click
            For intIndex As Integer = 0 To lbxGcmReportDevices.Items.Count - 1
                lbxGcmReportDevices.SetItemChecked(intIndex, True)
            Next
        End Sub
        Private Sub btnGcmReportUnselectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGcmReportUnselectAll.Click
            For intIndex As Integer = 0 To lbxGcmReportDevices.Items.Count - 1
                lbxGcmReportDevices.SetItemChecked(intIndex, False)
            Next
        End Sub
#End Region


        ''' <summary>
        ''' Only sets a flag. The report loop reads it before each device, so the device being
        ''' processed finishes before the run stops.
        ''' </summary>
        Private Sub btnGcmExceptionReportCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGcmExceptionReportCancel.Click
            GcmReportAbort = True
        End Sub
        ''' <summary>
        ''' Runs the report for each checked GCM, in list order, into one aggregate workbook. The
        ''' chosen option selects the file name, and only the Brief option also changes the report
        ''' flags.
        ''' </summary>
        Private Sub btnRunGcmExceptionReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGcmExceptionReportRun.Click
            Dim strReturn As String = String.Empty
            Windows.Forms.SwForm.HourglassOn(Me)
            GcmReportAbort = False
            btnGcmExceptionReportCancel.Enabled = True
            Dim intCheckedDeviceCount As Integer = lbxGcmReportDevices.CheckedIndices.Count
            Windows.Forms.SwProgressBar.Reset(pbGcmExceptionReport, intCheckedDeviceCount)
            Dim strFnResults As String = "GCM Exception Report (Aggregate).xls"

            If optGcmExceptionReportBrief.Checked = True Then
                strFnResults = "GCM Exception Report (Aggregate) (Brief).xls"
            ElseIf optGcmExceptionReportAllBlocks.Checked = True Then
                strFnResults = "GCM Exception Report (Aggregate) (with All Blocks).xls"
            End If

            ' An existing report with the same name is brought to its latest version before
            ' GetNodeManagedFile gives the path the report is written to.
            Dim qtOldReport As VeltaLiaFileNode = PmcContainer.FileManager.FindFileByName(strFnResults, False)
            If qtOldReport IsNot Nothing Then
                qtOldReport.EnsureLatestVersion(String.Empty, True, Nothing, True)
            End If
            strFnResults = PmcContainer.FileManager.GetNodeManagedFile(strFnResults, True)
            Dim xlSheet As Worksheet = Nothing
            Dim intRow As Integer = 0
            Dim strSummary As New System.Text.StringBuilder
            ' The header lines up with the summary rows built in RunGcmExceptionReport: 20
            ' characters for the device name, then 4 for the block count and 5 for the attribute
            ' count.
            strSummary.AppendLine(StrRepeat(" ", 20) & " Blk  Att")
            Dim intGcmBlockErrorCount As Integer = 0
            Dim intGcmAttributeErrorCount As Integer = 0
            Dim intCurrentDevice As Integer = 0
            Dim qtDev As VeltaLiaGcmDeviceNode
            ' xlSheet and intRow are passed ByRef on every call, so all devices write into the
            ' same worksheet, each starting where the previous one ended.
            For Each qtDev In lbxGcmReportDevices.CheckedItems
                If GcmReportAbort = True Then Exit For
                txtGcmExceptionReportStatus.Text = "Generating Exceptions for " & qtDev.DeviceName & "..."
                ' DoEvents lets the status text repaint and lets a Cancel click be handled between
                ' devices.
                System.Windows.Forms.Application.DoEvents()
                intCurrentDevice += 1
                Dim intBlockErrorCount As Integer = 0
                Dim intAttributeErrorCount As Integer = 0
                ' True only for the last checked device, such as the third of three. That call
                ' finishes the workbook, so a run cancelled earlier never reaches it.
                Dim boolFinishReport As Boolean = (intCurrentDevice = intCheckedDeviceCount)
                Dim strDeviceReturn As String = RunGcmExceptionReport(qtDev, strFnResults, xlSheet, intRow, boolFinishReport, strSummary, intBlockErrorCount, intAttributeErrorCount)
                ' Only the first error is kept; later devices still run, and their errors are
                ' dropped.
                If strDeviceReturn <> String.Empty AndAlso strReturn = String.Empty Then strReturn = strDeviceReturn
                intGcmBlockErrorCount += intBlockErrorCount
                intGcmAttributeErrorCount += intAttributeErrorCount
                ' Leaves a gap of two rows before the next device's section.
                intRow += 2
                lblBlockErrorCount.Text = "Block Errors: " & intGcmBlockErrorCount
                lblBlockErrorCount.ForeColor = SwColor.IIf(intGcmBlockErrorCount > 0, Color.Red, Color.Black)
                lblAttributeErrorCount.Text = "Attribute Errors: " & intGcmAttributeErrorCount
                lblAttributeErrorCount.ForeColor = SwColor.IIf(intGcmAttributeErrorCount > 0, Color.Red, Color.Black)
                txtGcmExceptionReportSummary.Text = strSummary.ToString
                txtGcmExceptionReportStatus.ScrollToCaret()
                Windows.Forms.SwProgressBar.IncrementValue(pbGcmExceptionReport)
            Next
            txtGcmExceptionReportStatus.Text = String.Empty
            Call Windows.Forms.SwForm.HourglassOff(Me)
            btnGcmExceptionReportCancel.Enabled = False
            If GcmReportAbort = True Then
                ' On cancel, the worksheet's application is shut down because the finishing call
                ' never ran.
                If xlSheet IsNot Nothing Then Call ShutdownApplication(xlSheet.Application)
                VeltaLiaMessageBox.ShowMessage("Report Cancelled")
            End If
            If Not strReturn = String.Empty Then MessageBox.Show(strReturn)
        End Sub
        ''' <summary>
        ''' Returns an empty string on success, otherwise the first error. A GCM with no block
        ''' manager, or whose blocks fail to load, adds no summary line and writes nothing to the
        ''' sheet, yet the caller still moves intRow on by two. As the last checked GCM it still
        ''' finishes the workbook the earlier ones wrote, adding only its name and headings. The
        ''' block graph must exist before GetPageRootBlocks, so it is restored when it has not been
        ''' created yet.
        ''' </summary>
        Private Function RunGcmExceptionReport(ByVal qtGcm As VeltaLiaGcmDeviceNode, ByVal strSaveAsFileName As String, ByRef xlSheet As Worksheet, ByRef intRow As Integer, ByVal boolFinishReport As Boolean, ByVal strSummary As System.Text.StringBuilder, ByRef intGcmBlockErrorCount As Integer, ByRef intGcmAttributeErrorCount As Integer) As String
            Dim strReturn As String = String.Empty
            If qtGcm.BlockManager("") Is Nothing Then GoTo Not_Generated
            Dim qtBlockReportPageRootList As VeltaLiaAsdBlockList
            strReturn = qtGcm.BlockManager("").EnsureAllIsLoaded()
            If strReturn <> String.Empty Then GoTo Not_Generated
            If qtGcm.BlockManager("").BlockList.BlockGraphCreated = False Then
                qtGcm.BlockManager("").BlockList.RestoreBlockGraphFromDataRow()
            End If
            qtBlockReportPageRootList = qtGcm.BlockManager("").BlockList.GetPageRootBlocks()
            ' Attribute report code errors and block exceptions are always shown; Brief adds the
            ' filter that limits output to blocks with attribute exceptions.
            Dim reportFlags As VeltaLiaGcmDeviceNode.GenerateBlockGraphReportFlags = VeltaLiaGcmDeviceNode.GenerateBlockGraphReportFlags.ShowAttributeReportCodeErrors Or VeltaLiaGcmDeviceNode.GenerateBlockGraphReportFlags.ShowBlockExceptions
            If optGcmExceptionReportBrief.Checked Then
                reportFlags = reportFlags Or VeltaLiaGcmDeviceNode.GenerateBlockGraphReportFlags.OnlyShowBlocksWithAttributeExceptions
            End If
            strReturn = qtGcm.GenerateBlockGraphReport(qtBlockReportPageRootList, True, strSaveAsFileName, reportFlags, 0, pbGcmExceptionReport2, intGcmBlockErrorCount, intGcmAttributeErrorCount, xlSheet, intRow, boolFinishReport)
            ' On a report error, this device gets no summary line.
            If strReturn <> String.Empty Then Return strReturn
            ' Appends one row per GCM in the header's column widths, holding this device's block
            ' and attribute counts.
            strSummary.AppendLine(StrPadLeft(qtGcm.DeviceName, 20, " ") & StrPadRight(intGcmBlockErrorCount.ToString, 4, " ") & StrPadRight(intGcmAttributeErrorCount.ToString, 5, " "))
            Return strReturn
Not_Generated:
            ' Skipped when no earlier device created a sheet, since there is then no workbook to
            ' finish. The empty block list, with no flags and no progress bar, adds no block rows.
            If boolFinishReport AndAlso xlSheet IsNot Nothing Then
                Dim strFinishReturn As String = qtGcm.GenerateBlockGraphReport(New VeltaLiaAsdBlockList(VeltaLiaAsdBlockFormat.Gcm), True, strSaveAsFileName, VeltaLiaGcmDeviceNode.GenerateBlockGraphReportFlags.None, 0, Nothing, intGcmBlockErrorCount, intGcmAttributeErrorCount, xlSheet, intRow, True)
                ' An earlier load error takes precedence over any error from finishing.
                If strReturn = String.Empty Then strReturn = strFinishReturn
            End If
            Return strReturn
        End Function
#End Region

    End Class
End Namespace
