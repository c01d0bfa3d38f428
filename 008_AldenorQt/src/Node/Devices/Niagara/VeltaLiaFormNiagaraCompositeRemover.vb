' Removes composite slots from the checked Niagara stations by rewiring every link that used them
' straight to the slot each composite ultimately stands for. btnStart_Click runs fixed phases over
' all selected devices: load each station from a preserved original config, catalog the composite
' properties declared in container schemas, resolve each composite through chains of composite
' links to a final destination, rewrite or delete links, then optionally save. Each phase finishes
' for every device before the next starts, so the link-rewrite phase can look up composites in any
' selected station. Initialize must run first; it sets DeviceContainer, fills the device list and
' supplies the container class names FindComposites searches for. Progress, warnings and errors
' accumulate in one message collection shown in the output box.
Imports System.Xml
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Containers

Namespace Node.Devices.Niagara
Public Class VeltaLiaFormNiagaraCompositeRemover


#Region " Declarations "

    ''' <summary>
    ''' One XML container element that declares composite properties in its schema, the device it
    ''' was found in, and the composites built from that schema.
    ''' </summary>
    Private Class CompositeContainer
        Public XmlContainer As XmlElement
        Public NiagaraItem As CrNiagaraDevice
        Public Composites As New CompositeList
    End Class

    Private Class CompositeContainerList
        Inherits List(Of CompositeContainer)
    End Class

    ''' <summary>
    ''' One composite slot. DestSwid and DestProperty stay empty until FindCompositeDestinations
    ''' fills them, and an empty DestSwid later means no destination was found.
    ''' </summary>
    Private Class Composite
        Public Container As CompositeContainer
        Public CompositeName As String = String.Empty
        Public DestSwid As String = String.Empty
        Public DestProperty As String = String.Empty
        Public NestLevels As Integer = 0
        Public DestIsGxObject As Boolean = False
        Public IsLonComposite As Boolean = False
        ''' <summary>
        ''' Dictionary key and link label for this composite: the container's swid, a dot, then the
        ''' property name. A container whose swid is S and property named in1 gives S.in1, the same
        ''' form FindCompositeDestinations builds from a link's node and property.
        ''' </summary>
        Public Function CompositeSwidEx() As String
            Return VeltaLiaNiagaraXmlFile.Node.GetSwid(Container.XmlContainer) + "." + CompositeName
        End Function
        ''' <summary>
        ''' With nothing resolved yet this returns just "." (empty + "." + empty), which the nesting
        ''' walk in FindCompositeDestinations then looks up.
        ''' </summary>
        Public Function DestSwidEx() As String
            Return DestSwid + "." + DestProperty
        End Function
    End Class

    Private Class CompositeList
        Inherits List(Of Composite)
    End Class

    ''' <summary>
    ''' Composites of one station keyed by CompositeSwidEx. Entries are added with Dictionary.Add,
    ''' so two composites with the same key raise ArgumentException in FindComposites.
    ''' </summary>
    Private Class CompositeDictionary
        Inherits Dictionary(Of String, Composite)

        Public Function FindCompositeBySwidEx(ByVal strSwidEx As String) As Composite
            If Not ContainsKey(strSwidEx) Then Return Nothing
            Return Item(strSwidEx)
        End Function

        ''' <summary>
        ''' Subscription URLs are reduced with StrEnsureNoPrefix and "/db" before the lookup,
        ''' matching the "/db" + swid + "." + property form that ChangeLinksGoingToComposites writes
        ''' back.
        ''' </summary>
        Public Function FindCompositeByUrl(ByVal strUrl As String) As Composite
            Dim strSwidEx As String

            strSwidEx = SwString.StrEnsureNoPrefix(strUrl, "/db")

            If Not ContainsKey(strSwidEx) Then Return Nothing
            Return Item(strSwidEx)
        End Function

    End Class

    ''' <summary>
    ''' Working state for one device through a run. Instances are the list box items, so ToString
    ''' supplies the text shown for each device.
    ''' </summary>
    Private Class CrNiagaraDevice
        Public NiagaraDevice As VeltaLiaNiagaraDeviceNode
        Public CompositeContainers As New CompositeContainerList
        Public CompositeDictionary As New CompositeDictionary
        Public Links As New VeltaLiaNiagaraXmlFileLinkList

        Public Overrides Function ToString() As String
            Return NiagaraDevice.GetFullPathByName("/")
        End Function

        Public Sub New(ByVal qtNiagaraDevice As VeltaLiaNiagaraDeviceNode)
            NiagaraDevice = qtNiagaraDevice
        End Sub

        ''' <summary>
        ''' Unloads the station and drops everything derived from it. PrepareNiagaraDevice calls it
        ''' before loading, and SaveStation calls it after writing the file.
        ''' </summary>
        Public Sub Reset()
            NiagaraDevice.StationManager.UnloadStation()
            CompositeContainers.Clear()
            CompositeDictionary.Clear()
            Links.Clear()
        End Sub

    End Class

    Private Class CrNiagaraDeviceList
        Inherits List(Of CrNiagaraDevice)
    End Class

    Private mvarDeviceContainer As VeltaLiaDeviceContainerNode
    Private mvarAbort As Boolean
    Private mvarSelectedCrNiagaraItems As CrNiagaraDeviceList
    ''' <summary>
    ''' Class names of the XML elements FindComposites treats as composite containers; filled by
    ''' Initialize.
    ''' </summary>
    Private CompositeContainerClassNames As New List(Of String)

#End Region

#Region " Public Properties "

    Public Property DeviceContainer() As VeltaLiaDeviceContainerNode
        Get
            Return mvarDeviceContainer
        End Get
        Set(ByVal value As VeltaLiaDeviceContainerNode)
            mvarDeviceContainer = value
        End Set
    End Property

    Public Property Abort() As Boolean
        Get
            Return mvarAbort
        End Get
        Set(ByVal value As Boolean)
            mvarAbort = value
        End Set
    End Property

    Private Property SelectedCrNiagaraDevices() As CrNiagaraDeviceList
        Get
            Return mvarSelectedCrNiagaraItems
        End Get
        Set(ByVal value As CrNiagaraDeviceList)
            mvarSelectedCrNiagaraItems = value
        End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' DoEvents lets the label repaint, because the whole run happens synchronously inside
    ''' btnStart_Click.
    ''' </summary>
    Public Sub SetStatusMessage(ByVal strMessage As String)
        lblStatus.Text = strMessage
        Application.DoEvents()
    End Sub

    Public Function Initialize(ByVal qtDeviceContainer As VeltaLiaDeviceContainerNode) As String
        Dim strError As String = String.Empty

        DeviceContainer = qtDeviceContainer
        LoadNiagaraDeviceList()
        With CompositeContainerClassNames
            .Add("tridium.containers.BundleNode")
            .Add("tridium.containers.CompositeNode")
            .Add("tridium.containers.GxPageNode")
        End With

        Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        ' These handlers close this form when the project closes; FormClosed removes them again.
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf Me.StudioForm_ProjectClosing
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf Me.StudioForm_ProjectClosed

        Return strError
    End Function
#End Region

#Region " Form Events "

    Private Sub StudioForm_ProjectClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Me.Close()
    End Sub

    Private Sub StudioForm_ProjectClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
    End Sub

    Private Sub VeltaLiaFormNiagaraCompositeRemover_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf Me.StudioForm_ProjectClosing
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf Me.StudioForm_ProjectClosed
    End Sub

    Private Sub btnToNotepad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToNotepad.Click
        Dim strTempFileName As String

        ' Writes the current log to Temp\Messages.txt under the application folder and opens it in
        ' Notepad. Only a failure to start Notepad is caught and shown.
        strTempFileName = SwFile.ApplicationPathWithTrailingSlash() + "Temp\Messages.txt"
        SwFile.FileWriteAll(strTempFileName, txtOutput.Text)
        Try
            Process.Start("notepad.exe", strTempFileName)
        Catch ex As Exception
            VeltaLiaMessageBox.ShowError(ex.Message)
        End Try
    End Sub
#End Region

#Region " Private Methods "

    Private Function FindCompositeBySwidExInAnyStation(ByVal strSwidEx As String) As Composite
        Dim compositeX As Composite
        Dim crNiagara As CrNiagaraDevice

        For Each crNiagara In SelectedCrNiagaraDevices
            compositeX = crNiagara.CompositeDictionary.FindCompositeBySwidEx(strSwidEx)
            If compositeX IsNot Nothing Then Return compositeX
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Checks each selected device in selection order and returns the first match. The answer is
    ''' complete only after FindComposites has run for every selected device.
    ''' </summary>
    Private Function FindCompositeByUrlInAnyStation(ByVal strUrl As String) As Composite
        Dim compositeX As Composite
        Dim crNiagara As CrNiagaraDevice

        For Each crNiagara In SelectedCrNiagaraDevices
            compositeX = crNiagara.CompositeDictionary.FindCompositeByUrl(strUrl)
            If compositeX IsNot Nothing Then Return compositeX
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds each Niagara device under DeviceContainer as a list item and checks every item by
    ''' default.
    ''' </summary>
    Private Sub LoadNiagaraDeviceList()
        Dim qtNiagaraDevice As VeltaLiaNiagaraDeviceNode
        Dim deviceList As VeltaLiaDeviceList

        lbxNiagaraDevices.Items.Clear()
        deviceList = DeviceContainer.GetDescendentDevices(False)
        For Each qtDevice As VeltaLiaDeviceNode In deviceList
            If qtDevice.IsNiagaraDevice Then
                qtNiagaraDevice = qtDevice.CastToNiagaraDevice
                lbxNiagaraDevices.Items.Add(New CrNiagaraDevice(qtNiagaraDevice))
            End If
        Next
        Aldenor.Windows.Forms.SwCheckedListBox.SetAllCheckState(lbxNiagaraDevices, CheckState.Checked)
    End Sub

    ''' <summary>
    ''' Every run starts from the same baseline. An existing config-Original.xml is reused as is.
    ''' Otherwise config.xml is copied to it once, and later runs read that copy while SaveStation
    ''' writes results back to config.xml. Returns an empty string with strError set on failure.
    ''' </summary>
    Private Function GetOriginalConfigFileName(ByVal qtNiagara As VeltaLiaNiagaraDeviceNode, _
                                               ByRef strError As String) As String
        Dim qtConfigFile, qtOriginalConfigFiles As VeltaLiaFileNode
        Dim strNewConfigFileName As String

        qtOriginalConfigFiles = qtNiagara.FileManager.FindFileByNameAndEnsureLatestVersion("config-Original.xml", strError)
        If qtOriginalConfigFiles IsNot Nothing Then Return qtOriginalConfigFiles.FileFullPath

        qtConfigFile = qtNiagara.FileManager.FindFileByNameAndEnsureLatestVersion("config.xml", strError)
        If qtConfigFile Is Nothing Then
            strError = "Unable to find 'config.xml' file: " + strError
            Return String.Empty
        End If
        strNewConfigFileName = qtNiagara.FileManager.GetNodeManagedFile("config-Original.xml", True)
        strError = SwFile.FileCopy(qtConfigFile.FileFullPath, strNewConfigFileName, True)
        If strError <> String.Empty Then
            strError = "Unable to copy 'config.xml' to 'config-Original.xml': " + strError
            Return String.Empty
        End If
        ' Refreshes the file manager's list so it includes the new copy before
        ' PrepareNiagaraDevice loads the station by that file name.
        qtNiagara.FileManager.RefreshList()
        Return strNewConfigFileName

    End Function

    ''' <summary>
    ''' Writes the in-memory, modified station to config.xml. Reset is called only after a
    ''' successful save, because it unloads the station being written. The saved file is then passed
    ''' to CleanXmlFile. Returns the first error found, or an empty string.
    ''' </summary>
    Private Function SaveStation(ByVal crNiagara As CrNiagaraDevice) As String
        Dim strError As String = String.Empty
        Dim strConfigXmlFile As String

        strConfigXmlFile = crNiagara.NiagaraDevice.FileManager.GetNodeManagedFile("config.xml", True)

        strError = crNiagara.NiagaraDevice.StationManager.SaveStation(strConfigXmlFile)
        If strError <> String.Empty Then Return strError

        crNiagara.Reset()
        GC.Collect()

        strError = VeltaLiaNiagaraXmlFile.File.CleanXmlFile(strConfigXmlFile, "")
        If strError <> String.Empty Then Return strError

        Return strError
    End Function

    ''' <summary>
    ''' Loads the device's station from config-Original.xml and captures all of its links. Those
    ''' link objects are what FindCompositeDestinations reads and ChangeLinksGoingToComposites
    ''' edits.
    ''' </summary>
    Private Function PrepareNiagaraDevice(ByVal crNiagara As CrNiagaraDevice) As String
        Dim strError As String = String.Empty
        Dim strOriginalConfigFileName As String

        crNiagara.Reset()

        strOriginalConfigFileName = GetOriginalConfigFileName(crNiagara.NiagaraDevice, strError)
        If strOriginalConfigFileName = String.Empty Then Return strError

        crNiagara.NiagaraDevice.StationManager.UnloadStation()
        strError = crNiagara.NiagaraDevice.StationManager.LoadStation("config-Original.xml")
        If strError <> String.Empty Then Return strError
        ' Replaces the empty list created with the device, so Links always holds the links of the
        ' station loaded here.
        crNiagara.Links = crNiagara.NiagaraDevice.StationManager.GetAllLinks

        Return strError
    End Function

    ''' <summary>
    ''' Searches the loaded station recursively for elements of the configured container classes.
    ''' Each property in a container's schema becomes a Composite, added both to the container and
    ''' to the device dictionary. A container is skipped if it has no schema element or its schema
    ''' has no property children. The XML is edited in place: the matching "&lt;name&gt;Default"
    ''' child under properties and the whole schema element are removed, so a saved station no
    ''' longer declares the composites.
    ''' </summary>
    Private Sub FindComposites(ByVal crNiagara As CrNiagaraDevice)
        Dim stationManager As VeltaLiaNiagaraStationManager
        Dim xmlContainers As List(Of XmlElement)
        Dim xmlContainerProperties, xmlContainerSchema, xmlContainerProperty As XmlElement
        Dim xmlContainerPropertyList As List(Of XmlElement)
        Dim newContainer As CompositeContainer
        Dim newComposite As Composite

        stationManager = crNiagara.NiagaraDevice.StationManager
        xmlContainers = VeltaLiaNiagaraXmlFile.Node.FindChildNodesByClass(stationManager.XmlStation, _
                                                                      CompositeContainerClassNames, True, Nothing)

        ' Only the container list is recreated here. The dictionary relies on the Reset done in
        ' PrepareNiagaraDevice to be empty.
        crNiagara.CompositeContainers = New CompositeContainerList
        For Each xmlContainer As XmlElement In xmlContainers
            xmlContainerSchema = Xml.SwXml.FindChildElementByName(xmlContainer, "schema", False)
            If xmlContainerSchema Is Nothing Then Continue For
            xmlContainerProperties = Xml.SwXml.FindChildElementByName(xmlContainer, "properties", False)
            xmlContainerPropertyList = Xml.SwXml.GetChildElementList(xmlContainerSchema, "property", False, Nothing)
            If xmlContainerPropertyList.Count = 0 Then Continue For

            newContainer = New CompositeContainer
            newContainer.NiagaraItem = crNiagara
            newContainer.XmlContainer = xmlContainer

            For Each xmlContainerProperty In xmlContainerPropertyList
                newComposite = New Composite
                newComposite.CompositeName = Xml.SwXml.GetChildNodeText(xmlContainerProperty, "name", "")
                newComposite.Container = newContainer
                newContainer.Composites.Add(newComposite)
                crNiagara.CompositeDictionary.Add(newComposite.CompositeSwidEx, newComposite)

                ' have to remove defaults so the new 3.1 RC56 version of Niagara AX doesn't puke.
                If xmlContainerProperties IsNot Nothing Then
                    Dim xmlContainerPropertyDefault As XmlElement
                    xmlContainerPropertyDefault = Xml.SwXml.FindChildElementByName(xmlContainerProperties, newComposite.CompositeName + "Default", False)
                    If xmlContainerPropertyDefault IsNot Nothing Then
                        xmlContainerProperties.RemoveChild(xmlContainerPropertyDefault)
                    End If
                End If
            Next

            crNiagara.CompositeContainers.Add(newContainer)
            ' The schema is removed only after all its properties have been read into composites.
            xmlContainer.RemoveChild(xmlContainerSchema)
        Next
    End Sub

    ''' <summary>
    ''' Works in three passes over one station: read composite links to get each composite's first
    ''' destination, follow chains where a destination is itself a composite, then check that each
    ''' final destination exists and note whether it is a GX object. Problems are returned as
    ''' warnings and never stop the run.
    ''' </summary>
    Private Function FindCompositeDestinations(ByVal crNiagara As CrNiagaraDevice) As SwMessageCollection
        Dim messages As New SwMessageCollection
        Dim compositeFound As Composite
        Dim linkLabel, property1, property2, node1, node2 As String

        For Each link As VeltaLiaNiagaraXmlFileLink In crNiagara.Links
            If Not link.IsAnyCompositeLink Then Continue For

            node1 = String.Empty
            node2 = String.Empty
            property1 = String.Empty
            property2 = String.Empty
            ' The end with the shorter node path is taken as the composite side. For nodes of
            ' equal length the else branch applies, so Node2 is treated as the composite.
            If link.Node1.Length < link.Node2.Length Then
                node1 = link.Node1
                property1 = link.Property1
                node2 = link.Node2
                property2 = link.Property2
            Else
                node1 = link.Node2
                property1 = link.Property2
                node2 = link.Node1
                property2 = link.Property1
            End If

            linkLabel = node1 + "." + property1
            ' The label is the composite-side node + "." + property, the same key format as
            ' CompositeSwidEx. A composite link whose composite side was not cataloged is reported
            ' and skipped.
            If Not crNiagara.CompositeDictionary.ContainsKey(linkLabel) Then
                messages.AddMessage("Unable to find composite for composite link from " + linkLabel + " to " + node2 + "." + property2, _
                                    SwMessageType.Warnings, 0, 0)
            Else
                compositeFound = crNiagara.CompositeDictionary.Item(linkLabel)
                compositeFound.DestSwid = node2
                compositeFound.DestProperty = property2
                compositeFound.IsLonComposite = link.IsLonCompositeLink
            End If
        Next

        ' Example of the walk: A.in points to B.in, and B.in is itself a composite pointing to
        ' C.x. A takes C.x as its destination and NestLevels becomes 1; the lookup of C.x then
        ' fails and the walk stops. If B was walked earlier in the dictionary's order, it already
        ' holds its final destination, so A may skip several levels in one step.
        For Each compositeY As Composite In crNiagara.CompositeDictionary.Values
            compositeFound = crNiagara.CompositeDictionary.FindCompositeBySwidEx(compositeY.DestSwidEx)
            Do Until compositeFound Is Nothing
                ' NestLevels can never legitimately reach the number of composites, so a chain
                ' that gets that far is reported as a loop. The composite keeps whatever
                ' destination the walk had reached.
                If compositeY.NestLevels >= crNiagara.CompositeDictionary.Count Then
                    messages.AddMessage("Composite links form a loop at composite " + compositeY.CompositeSwidEx, SwMessageType.Warnings, 0, 0)
                    Exit Do
                End If
                ' pass all the way to the very bottom, continually updating destinations.
                compositeY.DestSwid = compositeFound.DestSwid
                compositeY.DestProperty = compositeFound.DestProperty
                compositeFound = crNiagara.CompositeDictionary.FindCompositeBySwidEx(compositeY.DestSwidEx)
                compositeY.NestLevels += 1
            Loop
        Next

        ' Composites never named by a composite link still have an empty DestSwid and are reported
        ' here. DestIsGxObject decides whether rewritten links are promoted to "ui".
        For Each compositeZ As Composite In crNiagara.CompositeDictionary.Values
            If compositeZ.DestSwid = String.Empty Then
                messages.AddMessage("Cannot find destination link for composite " + compositeZ.CompositeSwidEx, SwMessageType.Warnings, 0, 0)
                Continue For
            End If
            Dim xmlDest As XmlElement
            xmlDest = crNiagara.NiagaraDevice.StationManager.FindNodeBySwid(compositeZ.DestSwid)
            If xmlDest Is Nothing Then
                messages.AddMessage("Cannot find destination object for composite " + compositeZ.CompositeSwidEx, SwMessageType.Warnings, 0, 0)
                Continue For
            End If
            If VeltaLiaNiagaraXmlFile.Node.IsGxObject(xmlDest) Then
                compositeZ.DestIsGxObject = True
            End If

        Next

        Return messages
    End Function

    ''' <summary>
    ''' Both counters are reset on entry, so they report this device only. External subscription
    ''' links get their URL and Node1 side retargeted. Composite links are deleted from the XML.
    ''' Every other link has each end retargeted independently, so one link can add 2 to
    ''' intMovedLinkCount.
    ''' </summary>
    Private Function ChangeLinksGoingToComposites(ByVal crNiagara As CrNiagaraDevice, _
                                                  ByRef intMovedLinkCount As Integer, _
                                                  ByRef intMovedExternalLinkCount As Integer) As SwMessageCollection
        Dim messages As New SwMessageCollection
        Dim compositeX As Composite

        intMovedLinkCount = 0
        intMovedExternalLinkCount = 0

        For Each link As VeltaLiaNiagaraXmlFileLink In crNiagara.Links
            If link.IsExternalSubscriptionLink Then
                ' The URL may name a composite in any selected station, which is why every
                ' device's composites must be cataloged before this phase.
                compositeX = FindCompositeByUrlInAnyStation(link.SubscriptionUrl)
                If compositeX IsNot Nothing Then
                    ' it's going to another station, fix the url
                    link.UpdateSubscriptionUrl("/db" + compositeX.DestSwid + "." + compositeX.DestProperty)
                    intMovedExternalLinkCount += 1
                End If
                ' After the URL check, the link's Node1 side is also retargeted if it is a
                ' composite of this station. The link is then finished either way.
                compositeX = crNiagara.CompositeDictionary.FindCompositeBySwidEx(link.Node1 + "." + link.Property1)
                If compositeX IsNot Nothing Then
                    link.UpdateNode1(compositeX.DestSwid, compositeX.DestProperty)
                    intMovedLinkCount += 1
                    Continue For
                End If
                Continue For
            End If

            ' remove intra-composite links
            If link.IsAnyCompositeLink Then
                ' Composite links were already consumed by FindCompositeDestinations. Detaching
                ' their XML keeps them out of the saved station, though the objects remain in
                ' Links.
                link.XmlLink.ParentNode.RemoveChild(link.XmlLink)
                Continue For
            End If

            ' update node1/property1/slot-path1
            compositeX = crNiagara.CompositeDictionary.FindCompositeBySwidEx(link.Node1 + "." + link.Property1)
            If compositeX IsNot Nothing Then
                link.UpdateNode1(compositeX.DestSwid, compositeX.DestProperty)
                intMovedLinkCount += 1
                ' promote link type from normal to ui if pointing to a GX object
                If compositeX.DestIsGxObject AndAlso link.Type = "normal" Then
                    link.UpdateType("ui")
                End If
            End If

            ' update node2/property2/slot-path2
            compositeX = crNiagara.CompositeDictionary.FindCompositeBySwidEx(link.Node2 + "." + link.Property2)
            If compositeX IsNot Nothing Then
                link.UpdateNode2(compositeX.DestSwid, compositeX.DestProperty)
                intMovedLinkCount += 1
                ' promote link type from normal to ui if pointing to a GX object
                If compositeX.DestIsGxObject AndAlso link.Type = "normal" Then
                    link.UpdateType("ui")
                End If
            End If

        Next

        Return messages
    End Function

#End Region

#Region " Button Events "

    ''' <summary>
    ''' Runs each phase for all selected devices before the next phase begins. A missing selection
    ''' or a preparation failure jumps to err and skips the remaining phases. A save failure stops
    ''' further saves, but stations already saved stay written. The err block always restores the UI
    ''' and shows the log.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim strError As String = String.Empty
        Dim messages As New SwMessageCollection
        Dim intMovedLinkCount, intMovedExternalLinkCount As Integer

        Aldenor.Windows.Forms.SwForm.HourglassOn(Me)
        btnStart.Enabled = False

        ' A snapshot of the checked devices. Cross-station URL lookups search only these devices.
        SelectedCrNiagaraDevices = New CrNiagaraDeviceList
        For Each crNiagara As CrNiagaraDevice In lbxNiagaraDevices.CheckedItems
            SelectedCrNiagaraDevices.Add(crNiagara)
        Next
        If SelectedCrNiagaraDevices.Count = 0 Then
            strError = "There are no selected Niagara Devices"
            GoTo err
        End If

        messages.AddMessage("Preparing Niagara Devices", SwMessageType.Information, 0, 0)
        SetStatusMessage("Preparing Niagara Devices..")
        For Each crNiagara As CrNiagaraDevice In SelectedCrNiagaraDevices
            messages.AddMessage("Device '" + crNiagara.NiagaraDevice.DeviceName + "'", SwMessageType.Information, 1, 0)
            strError = PrepareNiagaraDevice(crNiagara)
            If strError <> String.Empty Then
                strError = "Unable to prepare Niagara Device '" + crNiagara.NiagaraDevice.DeviceName + "': " + strError
                GoTo err
            End If
        Next

        messages.AddMessage("Finding Compositable Containers", SwMessageType.Information, 0, 0)
        SetStatusMessage("Finding Compositable Containers..")
        For Each crNiagara As CrNiagaraDevice In SelectedCrNiagaraDevices
            messages.AddMessage("Device '" + crNiagara.NiagaraDevice.DeviceName + "'", SwMessageType.Information, 1, 0)
            FindComposites(crNiagara)
            messages.AddMessage("Found " + SwString.StrPlural("composited container", crNiagara.CompositeContainers.Count, "s"), SwMessageType.Information, 2, 0)
            If chkDetailedReport.Checked Then
                For Each container As CompositeContainer In crNiagara.CompositeContainers
                    messages.AddMessage(SwString.StrPadLeft(SwString.StrPlural("composite", container.Composites.Count, "s"), 14, " ") + " in " + VeltaLiaNiagaraXmlFile.Node.GetSwid(container.XmlContainer), SwMessageType.Information, 3, 0)
                Next
            End If
        Next

        messages.AddMessage("Finding Composite Destinations", SwMessageType.Information, 0, 0)
        SetStatusMessage("Finding Composite Destinations...")
        For Each crNiagara As CrNiagaraDevice In SelectedCrNiagaraDevices
            messages.AddMessage("Device '" + crNiagara.NiagaraDevice.DeviceName + "'", SwMessageType.Information, 1, 0)
            Dim messagesCompositeDestinations As SwMessageCollection
            messagesCompositeDestinations = FindCompositeDestinations(crNiagara)
            If messagesCompositeDestinations.Count > 0 Then
                messages.AddList(messagesCompositeDestinations, 2)
            End If
            If chkDetailedReport.Checked Then
                For Each compositeY As Composite In crNiagara.CompositeDictionary.Values
                    Dim strMessage As String = compositeY.CompositeSwidEx + " --> " + compositeY.DestSwidEx
                    If compositeY.NestLevels > 0 Then
                        strMessage += " [was nested " + SwString.StrPlural("level", compositeY.NestLevels, "s") + "]"
                    End If
                    messages.AddMessage(strMessage, SwMessageType.Information, 2, 0)
                Next
            End If
        Next

        ' By now FindComposites and FindCompositeDestinations have run for every selected device,
        ' so external URL rewrites can resolve composites in other stations.
        messages.AddMessage("Moving Links to Composites to Actual Destination", SwMessageType.Information, 0, 0)
        SetStatusMessage("Moving Links to Composites to Actual Destination...")
        For Each crNiagara As CrNiagaraDevice In SelectedCrNiagaraDevices
            messages.AddMessage("Device '" + crNiagara.NiagaraDevice.DeviceName + "'", SwMessageType.Information, 1, 0)
            Dim messagesCompositeDestinations As SwMessageCollection
            messagesCompositeDestinations = ChangeLinksGoingToComposites(crNiagara, intMovedLinkCount, intMovedExternalLinkCount)
            If messagesCompositeDestinations.Count > 0 Then
                messages.AddList(messagesCompositeDestinations, 2)
            End If
            messages.AddMessage("Moved " + SwString.StrPlural("intra-station link", intMovedLinkCount, "s"), SwMessageType.Information, 2, 0)
            If intMovedExternalLinkCount > 0 Then
                messages.AddMessage("Moved " + SwString.StrPlural("external link", intMovedExternalLinkCount, "s"), SwMessageType.Information, 2, 0)
            End If
        Next

        ' When saving is unchecked, the edits exist only in the loaded stations; the next run's
        ' Reset unloads them unsaved.
        If chkSaveStations.Checked Then
            messages.AddMessage("Saving stations", SwMessageType.Information, 0, 0)
            SetStatusMessage("Saving stations...")
            For Each crNiagara As CrNiagaraDevice In SelectedCrNiagaraDevices
                messages.AddMessage("Device '" + crNiagara.NiagaraDevice.DeviceName + "'", SwMessageType.Information, 1, 0)
                strError = SaveStation(crNiagara)
                If strError <> String.Empty Then
                    Exit For
                End If
            Next
        End If


' Reached both on normal completion and through GoTo on an error.
err:
        SetStatusMessage(String.Empty)
        Aldenor.Windows.Forms.SwForm.HourglassOff(Me)
        btnStart.Enabled = True

        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError(strError)
            messages.AddBlankMessage()
            messages.AddMessage(strError, SwMessageType.Errors, 0, 0)
        End If

        ' The log is shown in every case, with the error appended last when there is one.
        txtOutput.Text = messages.GetMessageLog(True, vbCrLf)
    End Sub

#End Region

End Class
End Namespace
