Imports System.Data.OleDb
Imports Aldenor.Drivers.Utility
Imports Aldenor.Utility
Imports Aldenor.Qt.Compiler.VeltaLiaCompilerAsdGcmToUnc
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Lon
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Node.Devices.Signal
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Logs
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Panel
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Schedules
Imports Aldenor.Qt.Node.ControlPoints
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Screens
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Calendars
Imports Aldenor.Qt.Node.Schedules
Imports Aldenor.Qt.Node.Setpoints
Imports Aldenor.IO
Imports Aldenor.Utility.SwCollection
Imports Aldenor.Utility.SwString
Imports Aldenor.Validate
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Utility.SwCsv
Imports Aldenor.Utility.SwXml
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Files.Projects
Imports System.Xml

Namespace Compiler
Partial Public Class VeltaLiaFormCompilerNw8k
    Inherits System.Windows.Forms.Form

#Region "Fields"
#End Region

#Region "Compiler Utility Methods"
    ''' <summary>Prepares a Gcm for compilation to an UNC by creating the required
    ''' default tables in the Gcm's file system.  The objective of this subroutine
    ''' is to add the extensions to the default ASD tables necessary to convert the
    ''' same information to an UNC.
    ''' 
    ''' <para>Returns an error string if there are problems with the Gcm's file system
    ''' </para>
    ''' </summary>
    Private Function PrepareGcmDeviceInputSheets(ByVal qtGcm As VeltaLiaGcmDeviceNode, ByVal ml As SwMessageCollection, ByVal mlMarkers As SwMessageCollection) As String
        Dim GcmDeviceName As String
        Dim EtoDeviceName As String
        Dim GcmCalendarsFileName As String
        Dim AsdDeviceExtFileName As String
        Dim GcmNvDptSetpointFileName As String
        Dim GcmNvAptSetpointFileName As String
        Dim GcmLcmFileName As String

        Dim bGenerated As Boolean
        Dim qtSchedules As VeltaLiaScheduleList
        Dim qtCalendars As VeltaLiaCalendarList
        Dim qtSetpoints As VeltaLiaSetpointList
        Dim errmsg As String = String.Empty

        ' We need to define the basic Schedule tables that will be used as input to the compiler
        ' based on the content of a template ASD BacNet device.  If these tables don't exist
        ' on the Gcm, then we will copy the sheets from the template file in the Driver folder and
        ' let the user fill them in further.

        ' Schedules
        StatusMessageStart("Loading and/or creating Schedule Input Sheet for GCM '" & qtGcm.DeviceName & "'", mlMarkers)
        GcmDeviceName = SwFile.FileSpecCleanFileName(qtGcm.Name.Value) & " Schedules.xls"
        ' The schedule generator is also told whether to create daily block schedules, based on
        ' the project container setting.
        errmsg = GenerateGcmSchedulesInputSheet(qtGcm, GcmDeviceName, False, bGenerated, PmcContainer.PmcCreateDailyBlockSchedules.Value)
        ' The file list is refreshed before the error check, so it shows whatever the generator
        ' wrote even when it failed.
        qtGcm.FileManager.RefreshList()
        If errmsg <> String.Empty Then Return errmsg
        If bGenerated Then ml.AddMessage("Automatically created Schedules Input Sheet for GCM  '" & qtGcm.DeviceName & "'", SwMessageType.Information, 1, 0)
        ' LoadScheduleList returns Nothing on failure and puts the reason in errmsg.
        qtSchedules = LoadScheduleList(qtGcm, GcmDeviceName, "Schedules", errmsg)
        If qtSchedules Is Nothing Then Return errmsg
        ' PmcParams lists are only appended to here and never cleared, so each Gcm processed adds
        ' its rows to the ones already collected.
        PmcParams.Schedules.AddRange(qtSchedules)
        StatusMessageEnd(mlMarkers)

        ' Calendars
        StatusMessageStart("Loading and/or creating Calendar Input Sheet for GCM '" & qtGcm.DeviceName & "'", mlMarkers)
        GcmCalendarsFileName = SwFile.FileSpecCleanFileName(qtGcm.Name.Value) & " Calendars.xls"
        errmsg = GenerateGcmCalendarsInputSheet(qtGcm, GcmCalendarsFileName, False, bGenerated)
        qtGcm.FileManager.RefreshList()
        If errmsg <> String.Empty Then Return errmsg
        If bGenerated Then ml.AddMessage("Automatically created Calendars Input Sheet for GCM  '" & qtGcm.DeviceName & "'", SwMessageType.Information, 1, 0)
        qtCalendars = LoadCalendarList(qtGcm, GcmCalendarsFileName, "Calendars", errmsg)
        If qtCalendars Is Nothing Then Return errmsg
        PmcParams.Calendars.AddRange(qtCalendars)
        StatusMessageEnd(mlMarkers)

        ' Asd Devices
        StatusMessageStart("Loading and/or creating Asd Device Input Sheet for GCM '" & qtGcm.DeviceName & "'", mlMarkers)
        AsdDeviceExtFileName = SwFile.FileSpecCleanFileName(qtGcm.Name.Value) & " Asd Devices.xls"
        ' This requires at least one destination UNC. Only the first one's name is passed to the
        ' Asd device sheet.
        EtoDeviceName = qtGcm.PmGenDestinationUncs(0).DeviceName
        errmsg = GenerateGcmAsdDeviceExtInputSheet(qtGcm, AsdDeviceExtFileName, False, bGenerated, EtoDeviceName)
        qtGcm.FileManager.RefreshList()
        If errmsg <> String.Empty Then Return errmsg
        If bGenerated Then ml.AddMessage("Automatically created Asd Device Input Sheet for GCM  '" & qtGcm.DeviceName & "'", SwMessageType.Information, 1, 0)
        ' Unlike the list loaders, this reports failure only through its returned string and adds
        ' to PmcParams itself.
        errmsg = LoadAsdDeviceExtensionTable(PmcParams, qtGcm, AsdDeviceExtFileName, "Asd Devices")
        If errmsg <> String.Empty Then Return errmsg
        StatusMessageEnd(mlMarkers)

        ' Create APT Setpoints Table
        StatusMessageStart("Loading and/or creating Apt Setpoint Input Sheet for GCM '" & qtGcm.DeviceName & "'", mlMarkers)
        GcmNvAptSetpointFileName = SwFile.FileSpecCleanFileName(qtGcm.Name.Value) & " Setpoints - Apt.xls"
        errmsg = VeltaLiaCompilerAsdGcmToUnc.Setpoints.GenerateGcmAptSetpointsInputSheet(PmcParams, qtGcm, GcmNvAptSetpointFileName, False, bGenerated)
        qtGcm.FileManager.RefreshList()
        If errmsg <> String.Empty Then Return errmsg
        If bGenerated Then ml.AddMessage("Automatically created Apt Setpoint Input Sheet for GCM  '" & qtGcm.DeviceName & "'", SwMessageType.Information, 1, 0)
        ' Apt and Dpt setpoints are both read from a worksheet named "Setpoints" and appended to
        ' the same PmcParams.Setpoints list.
        qtSetpoints = LoadSetpointList(qtGcm, GcmNvAptSetpointFileName, "Setpoints", errmsg)
        If qtSetpoints Is Nothing Then Return errmsg
        PmcParams.Setpoints.AddRange(qtSetpoints)
        StatusMessageEnd(mlMarkers)

        ' Create DPT Setpoints Table
        StatusMessageStart("Loading and/or creating Dpt Setpoint Input Sheet for GCM '" & qtGcm.DeviceName & "'", mlMarkers)
        GcmNvDptSetpointFileName = SwFile.FileSpecCleanFileName(qtGcm.Name.Value) & " Setpoints - Dpt.xls"
        errmsg = VeltaLiaCompilerAsdGcmToUnc.Setpoints.GenerateGcmDptSetpointsInputSheet(PmcParams, qtGcm, GcmNvDptSetpointFileName, False, bGenerated)
        qtGcm.FileManager.RefreshList()
        If errmsg <> String.Empty Then Return errmsg
        If bGenerated Then ml.AddMessage("Automatically created Dpt Setpoint Input Sheet for GCM  '" & qtGcm.DeviceName & "'", SwMessageType.Information, 1, 0)
        qtSetpoints = LoadSetpointList(qtGcm, GcmNvDptSetpointFileName, "Setpoints", errmsg)
        If qtSetpoints Is Nothing Then Return errmsg
        PmcParams.Setpoints.AddRange(qtSetpoints)
        StatusMessageEnd(mlMarkers)

        ' Create the LCM table
        StatusMessageStart("Loading and/or creating LCM Input Sheet for GCM '" & qtGcm.DeviceName & "'", mlMarkers)
        GcmLcmFileName = SwFile.FileSpecCleanFileName(qtGcm.Name.Value) & " LCMs.xls"
        ' The LCM sheet is only generated or checked here. Nothing in this function loads its
        ' contents.
        errmsg = VeltaLiaCompilerAsdGcmToUnc.GenerateGcmLcmInputSheet(PmcParams, qtGcm, GcmLcmFileName, False, bGenerated)
        qtGcm.FileManager.RefreshList()
        If errmsg <> String.Empty Then Return errmsg
        If bGenerated Then ml.AddMessage("Automatically created LCM Input Sheet for GCM  '" & qtGcm.DeviceName & "'", SwMessageType.Information, 1, 0)
        StatusMessageEnd(mlMarkers)

        ' Every non-empty error has already returned, so this returns an empty string.
        Return errmsg
    End Function

    ''' <summary>Loads the existing Lon Device information from the config.xml file from the Lon Trunk
    ''' container that was saved when the Lon Network was learned, and copies the addressing
    ''' information of each matching Lon Shadow Object to the Lon Devices on the Gcm.
    ''' 
    ''' <para>This function is only useful for single LNC projects.  It will not handle multiple
    ''' LNC projects.
    ''' </para>
    ''' </summary>
    Private Function PrepareGcmDeviceLonDevices(ByVal qtGcm As VeltaLiaGcmDeviceNode, ByVal ml As SwMessageCollection, ByVal mlMarkers As SwMessageCollection) As String
        Dim errmsg As String = String.Empty
        Dim xmlLonTrunk As XmlElement
        Dim qtLonDevices As VeltaLiaLonDeviceList
        Dim xmlLonShadowObjectList As List(Of XmlElement)
        Dim qtLonTrunk As VeltaLiaFileNode
        Dim qtStationManager As VeltaLiaNiagaraStationManager
        Dim xmlLonTrunkList As List(Of XmlElement)
        Dim qtLonBus As VeltaLiaLonBusNode
        Dim qtUnc As VeltaLiaNiagaraDeviceNode

        StatusMessageStart("Loading Lon Device information for LNC '" & qtGcm.DeviceName & "'", mlMarkers)

        ' We need to find the Lon Bus on the Gcm.
        qtLonBus = qtGcm.GetChildBuses().FindLonBus("")
        If qtLonBus Is Nothing Then
            errmsg = "Unable to find Lon Bus on LNC"
        Else
            ' Declare the new Lon device list and populate it from the Lon Bus.
            qtLonDevices = New VeltaLiaLonDeviceList()
            ' This collects descendant devices, so Lon devices nested below the bus are matched as
            ' well.
            For Each qtLonDevice As VeltaLiaLonDeviceNode In qtLonBus.GetDescendentDevices()
                qtLonDevices.Add(qtLonDevice)
            Next

            ' If there are no Lon Devices on this Gcm, we don't need to do anything here.
            If qtLonDevices.Count = 0 Then
                ' Having no Lon devices counts as success. No config file is needed and no station
                ' is loaded.
                Return String.Empty
            End If

            ' LNC compiler requires that all of the Lon devices get added to the LNC in the
            ' Lon Object Manager.  The GCM contains one object for each device on the Lon Shadow
            ' page.  In fact, it contains a duplicate copy of the lon bus and all of the
            ' devices and objects including all of the addressing information, so we merely
            ' need to copy the Lon Bus to the LNC.

            ' Read the config.xml file into a station, then copy all the devices
            If qtGcm.LonConfigFileName.Value = String.Empty Then
                errmsg = "There is no config*.xml file containing the learned Lon Shadow Objects for LNC '" & qtGcm.GcmName & "'.  Open the LNC Wizard and go to the SIM Blocks tab."
            Else
                ' Rather than re-run the Lon Wizard, which generates the exact same code, output and input
                ' devices, we are going to use the most recent copy of the Lon configuration that we saved
                ' the last time we ran the Lon Wizard.  That file is the latest config*.xml file which is
                ' saved on the Gcm as LonConfigFileName.
                qtLonTrunk = qtGcm.FileManager.FindFileByNameAndEnsureLatestVersion(qtGcm.LonConfigFileName.Value, errmsg)
                ' errmsg from the lookup is kept and prefixed with the file and LNC names.
                If qtLonTrunk Is Nothing Then
                    errmsg = "Unable to access '" & qtGcm.LonConfigFileName.Value & "' for LNC '" & qtGcm.GcmName & "': " & errmsg
                Else

                    ' This station manager is separate from any UNC's station. It only holds the
                    ' learned config file.
                    qtStationManager = New VeltaLiaNiagaraStationManager(Nothing)
                    errmsg = qtStationManager.LoadStation(qtLonTrunk.FileFullPath)
                    ' A station load failure returns at once. The trunk and station are not stored
                    ' on the Gcm in that case.
                    If errmsg <> String.Empty Then Return errmsg

                    ' There will be two LonTrunk objects in this file, one for the UNC (which we are going to 
                    ' ignore), and one for the Gcm.  We need to find the Gcm version of the file.  If the user
                    ' ran the Lon Wizard multiple times since they opened the CTL, there could be extranous 
                    ' config*.xml files in the Gcm directory, so we need to ensure that we find the correct
                    ' copy of the Lon Trunk.
                    xmlLonTrunkList = VeltaLiaNiagaraXmlFile.Node.FindChildNodesByClass(qtStationManager.XmlStation, "tridiumx.lonworks.containers.LonTrunkNode")
                    If xmlLonTrunkList.Count = 0 Then
                        errmsg = "There is no LonTrunk container in the station"
                    Else
                        ' Only the first LonTrunkNode returned is used, so which trunk is taken
                        ' depends on the order FindChildNodesByClass returns them in.
                        xmlLonTrunk = xmlLonTrunkList(0)

                        ' We need to learn xmlLonTrunk in InitNetworkPre() and then use it again here because the Compiler may have 
                        ' created another Lon Device and detatched the old one from the tree we just read from the XML file.  This
                        ' will have the latest copy of the config.xml loaded in it.
                        qtGcm.PmGenLonLearnStation = qtStationManager   ' Destroy this object after we copy it back to the LNC
                        ' PrepareUncLonTrunkChannelsAndRouters reads PmGenLonLearnXmlLonTrunk from
                        ' the Gcm, so both of these assignments must happen before the call below.
                        qtGcm.PmGenLonLearnXmlLonTrunk = xmlLonTrunk    ' Use this copy of the Lon Trunk to update the Shadow block

                        ' Move the Lon Channels and Routers to the UNC.  We are doing this at the beginning.
                        ' Fortunately, the sim blocks aren't checking to see if the UNC is too full.
                        qtUnc = qtGcm.PmGenDesitnationSingleUnc()
                        If qtUnc IsNot Nothing Then
                            ' This runs before device matching so the UNC's trunk has its channels
                            ' and routers before any devices are processed.
                            errmsg = PrepareUncLonTrunkChannelsAndRouters(qtUnc, qtGcm)
                            If errmsg <> String.Empty Then Return errmsg
                        End If

                        ' Find the Lon Devices in the Lon Trunk that was learned from the Lon Network.
                        xmlLonShadowObjectList = VeltaLiaNiagaraXmlFile.Lon.FindLonDevices(xmlLonTrunk, VeltaLiaNiagaraXmlFile.Lon.FindLonDevicesFlags.IncludeLonDevices)

                        ' Learn each lon device on the Gcm and copy the Lon Device from its matching
                        ' Lon Device from the config.xml file to pmGenLonShadowObjectTemplateXml.
                        For Each qtLonDevice As VeltaLiaLonDeviceNode In qtLonDevices
                            ' This is cleared first so the check after the loop reports devices
                            ' with no match, and a template kept from an earlier run cannot stand
                            ' in for a missing one.
                            qtLonDevice.PmGenLonShadowObjectTemplateXml = Nothing
                            For Each xmlLonDevice As XmlElement In xmlLonShadowObjectList
                                Dim nodeLonDevice As VeltaLiaNiagaraNodeWrapper = New VeltaLiaNiagaraNodeWrapper(xmlLonDevice)
                                Dim nLonSubnetId As Integer = nodeLonDevice.GetPropertyInteger("subnetNodeId.subnetId", 0)
                                Dim nLonNodeId As Integer = nodeLonDevice.GetPropertyInteger("subnetNodeId.nodeId", 0)
                                ' A shadow object matches only when both its subnet and node IDs
                                ' equal the device's. For example, a device at subnet 1, node 5
                                ' matches only the element whose subnetNodeId holds subnetId=1 and
                                ' nodeId=5. Missing properties read as 0, so such an element can
                                ' only match a device at subnet 0, node 0.
                                If nLonSubnetId <> qtLonDevice.LonSubnetId.Value OrElse nLonNodeId <> qtLonDevice.LonNodeId.Value Then Continue For
                                Dim strManufacturer As String = String.Empty
                                Dim strClass As String = String.Empty
                                qtLonDevice.LonNeuronId.Value = nodeLonDevice.GetPropertyString("neuronId.neuronId", "")
                                qtLonDevice.LonChannelId.Value = nodeLonDevice.GetPropertyInteger("channelId", 0)
                                VeltaLiaNiagaraXmlFile.Lon.ParseLonDeviceClassName(nodeLonDevice.Class, strManufacturer, strClass)
                                qtLonDevice.LonProfileManufacturerName.Value = strManufacturer
                                qtLonDevice.LonProfileClassName.Value = strClass
                                qtLonDevice.PmGenLonShadowObjectTemplateXml = xmlLonDevice
                                ' The first matching element wins. Later elements with the same
                                ' subnet/node pair are never looked at.
                                Exit For
                            Next
                            If qtLonDevice.PmGenLonShadowObjectTemplateXml Is Nothing Then
                                ' A missing match is only a warning. Devices that were not matched
                                ' keep their previous addressing values and a Nothing template.
                                ml.AddMessage("Unable to find matching Lon Shadow Object for Lon Device '" & qtLonDevice.DeviceName & "'", SwMessageType.Warning, 0, 0)
                            End If
                        Next

                        ' The status marker is only ended on the path where devices were matched.
                        ' Earlier exits return without ending it.
                        StatusMessageEnd(mlMarkers)
                    End If
                End If
            End If
        End If

        Return errmsg
    End Function

    ''' <summary>Copies the Lon Channels and Routers from the learned Lon Trunk of the Gcm
    ''' to the Lon Trunk of the UNC's station.
    ''' </summary>
    Private Function PrepareUncLonTrunkChannelsAndRouters(ByVal qtUnc As VeltaLiaNiagaraDeviceNode, ByVal qtGcm As VeltaLiaGcmDeviceNode) As String
        Dim errmsg As String = String.Empty
        Dim xmlLonTrunkSource As XmlElement
        Dim xmlLonTrunkDest As XmlElement
        Dim xmlLonList As List(Of XmlElement)
        Dim xmlLonNewList As List(Of XmlElement)
        Dim xmlNew As XmlElement

        ' This makes sure the UNC station has a LonWorks service and a Lon trunk before anything
        ' is copied into it.
        VeltaLiaNiagaraXmlFile.Lon.FindOrCreateLonWorksService(qtUnc.StationManager.XmlStation)
        xmlLonTrunkDest = VeltaLiaNiagaraXmlFile.Lon.FindOrCreateLonTrunk(qtUnc.StationManager.XmlStation)
        xmlLonList = New List(Of XmlElement)
        ' Channels are collected before routers into the same list, which fixes the order in which
        ' they are copied to the UNC.
        VeltaLiaNiagaraXmlFile.Node.FindChildNodesByClass(qtGcm.PmGenLonLearnXmlLonTrunk, "tridiumx.lonworks.containers.LonChannel", False, xmlLonList)
        VeltaLiaNiagaraXmlFile.Node.FindChildNodesByClass(qtGcm.PmGenLonLearnXmlLonTrunk, "tridiumx.lonworks.devices.LonRouter", False, xmlLonList)
        xmlLonNewList = New List(Of XmlElement)

        ' Copy the lon channels and routers from the Gcm to the Unc
        For Each xmlLonTrunkSource In xmlLonList
            ' Each copy overwrites errmsg, so the string returned is the one from the last node
            ' copied.
            xmlNew = VeltaLiaNiagaraXmlFile.Node.CopyNodeToStation(xmlLonTrunkDest, xmlLonTrunkSource, False, errmsg)
            xmlLonNewList.Add(xmlNew)
        Next
        ' This replaces the UNC's list rather than appending to it. Its order follows xmlLonList,
        ' with channels first and routers after.
        qtUnc.StationManager.XmlLonChannelsAndRouters = xmlLonNewList

        Return errmsg
    End Function

    ''' <summary>
    ''' Loads or generates the Signal system's input sheets and adds its screens and setpoints to
    ''' PmcParams. Every failure jumps to Done, so the file list is refreshed on every exit path,
    ''' and the returned string holds the first error hit.
    ''' </summary>
    Private Function PrepareSignalSystem(ByVal qtSignal As VeltaLiaSignalSystemNode, ByVal ml As SwMessageCollection, ByVal mlMarkers As SwMessageCollection) As String
        Dim SignalMonitorFileName As String
        Dim SignalPointsFileName As String
        Dim SignalParameterSetpointFileName As String
        Dim qtSetpoints As VeltaLiaSetpointList
        Dim msgTableErrors As SwMessageCollection
        Dim mlResults As SwMessageCollection = New SwMessageCollection
        Dim bGenerated As Boolean
        Dim errmsg As String = String.Empty
        Dim SignalInputOverrideSetpointFileName As String
        Dim qtScreen As VeltaLiaScreenNode
        Dim db As SwDbConnection
        Dim qtPoints As DataTable
        Dim sqlMonitorPoint As String
        Dim GcmNvOutputSetpointFileName As String

        ' We need to clear out prior errors.
        qtSignal.SignalSystemManager.ResetForCompiler()

        ' Sync the screen structure of the screen definition file to the file system
        errmsg = qtSignal.SignalSystemManager.LoadForCompiler()
        ' If LoadForCompiler fails, no sheet is generated or loaded for this Signal system.
        If errmsg <> String.Empty Then GoTo Done

        StatusMessageStart("Loading and/or Generating Monitor Screen Input Sheet for Signal System '" & qtSignal.DeviceName & "'", mlMarkers)
        SignalMonitorFileName = SwFile.FileSpecCleanFileName(qtSignal.Name.Value) & " Monitor Screens Input Sheet.xls"
        errmsg = qtSignal.SignalSystemManager.LoadMonitorScreenImportSheetFields(SignalMonitorFileName, "Monitor Screens")
        errmsg = VeltaLiaCompilerAsdGcmToUnc.Signal.GenerateSignalMonitorScreensInputSheet(PmcParams, qtSignal, SignalMonitorFileName, True, bGenerated)
        qtSignal.FileManager.RefreshList()
        If errmsg <> String.Empty Then GoTo Done
        If bGenerated Then ml.AddMessage("Generated Monitor Screen Input Sheet for Signal System  '" & qtSignal.DeviceName & "'", SwMessageType.Information, 1, 0)
        StatusMessageEnd(mlMarkers)

        ' Copy the monitor screens into the screen master
        If qtSignal.GetScreenContainer Is Nothing OrElse qtSignal.GetScreenContainer.GetChildScreens.Count = 0 Then
            ' Having no imported monitor screens is a hard error. Nothing after this point runs.
            errmsg = "There are no Monitor Screens imported in Signal System '" & qtSignal.DeviceName & "'"
            GoTo Done
        End If
        For Each qtScreen In qtSignal.GetScreenContainer.GetChildScreens
            PmcParams.Screens.Add(qtScreen)
        Next

        ' Create a table for importing the monitor file point definitions
        SignalPointsFileName = SwFile.FileSpecCleanFileName(qtSignal.Name.Value) & " Monitor Points Input Sheet.xls"

        Dim SignalPointsFileSpec As String = qtSignal.FileManager.GetNodeManagedFile(SignalPointsFileName, True)
        ' The Monitor Points sheet is optional. Without it the lookup table is Nothing, and the
        ' Gcm Output Override Setpoints step further down is skipped entirely.
        If SwFile.FileExists(SignalPointsFileSpec) Then
            StatusMessageStart("Loading Signal Monitor Points Input Sheet for Signal System '" & qtSignal.DeviceName & "'", mlMarkers)
            ' In OLE DB Excel queries, the trailing $ makes [Monitor Points$] address the whole
            ' worksheet named Monitor Points.
            sqlMonitorPoint = "SELECT * FROM [Monitor Points$]"
            db = New SwDbConnection(SignalPointsFileSpec)
            qtPoints = db.ExecuteDataTable(sqlMonitorPoint, "Points", errmsg)
            ' ExecuteDataTable returns Nothing on failure. Its errmsg text is wrapped with the
            ' sheet's file name.
            If qtPoints Is Nothing Then
                errmsg = "Unable to load Signal Monitor Points Input Sheet from '" & SignalPointsFileName & "': " & errmsg
                GoTo Done
            End If

            qtSignal.SignalSystemManager.PmGenMonitorPointsLookupTable = New SwLookupTable(qtPoints)
            qtSignal.SignalSystemManager.PmGenMonitorPointsLookupTable.IgnoreErrors = True
            StatusMessageEnd(mlMarkers)
        Else
            ' Clearing the table here stops a table loaded by an earlier compile from enabling the
            ' output override step for this one.
            qtSignal.SignalSystemManager.PmGenMonitorPointsLookupTable = Nothing
        End If

        StatusMessageStart("Loading and/or creating LCM Point Input Sheet for Signal System '" & qtSignal.DeviceName & "'", mlMarkers)
        PmcParams.SignalLcmPoints = VeltaLiaCompilerAsdGcmToUnc.Signal.GenerateSignalLcmPointList(PmcParams, qtSignal, errmsg)
        If errmsg <> String.Empty Then GoTo Done
        StatusMessageEnd(mlMarkers)

        StatusMessageStart("Loading and/or creating Gcm Input Override Setpoints Input Sheet for Signal System '" & qtSignal.DeviceName & "'", mlMarkers)
        SignalInputOverrideSetpointFileName = SwFile.FileSpecCleanFileName(qtSignal.Name.Value) & " Gcm Input Override Setpoints.xls"
        ' mlResults is renewed before each later setpoint sheet generator, so each generated sheet
        ' adds only its own messages to ml.
        errmsg = VeltaLiaCompilerAsdGcmToUnc.Setpoints.GenerateSignalGcmInputOverrideSetpointsInputSheet(PmcParams, qtSignal, SignalInputOverrideSetpointFileName, False, bGenerated, mlResults)
        qtSignal.FileManager.RefreshList()
        If errmsg <> String.Empty Then GoTo Done
        If bGenerated Then
            ml.AddMessage("Automatically created Gcm Input Override Setpoints Input Sheet for Signal System  '" & qtSignal.DeviceName & "'", SwMessageType.Information, 1, 0)
            If mlResults.Count > 0 Then ml.AddList(mlResults, 1)
        End If
        StatusMessageEnd(mlMarkers)

        ' Append the Override setpoint table to the SetpointList.
        qtSetpoints = LoadSetpointList(qtSignal, SignalInputOverrideSetpointFileName, "Setpoints", errmsg)
        ' LoadSetpointList signals failure with Nothing and reports the reason in errmsg, which
        ' Done returns.
        If qtSetpoints Is Nothing Then GoTo Done
        msgTableErrors = qtSetpoints.GetSetpointErrorMessages()
        ' Errors found in the table's rows are reported to ml as errors but do not stop the
        ' compile. The setpoints are still added below.
        If msgTableErrors.Count > 0 Then
            ml.AddMessage("There are errors in the GCM Input Attribute Override Setpoint Table for Signal system '" & qtSignal.Name.Value, SwMessageType.Error, 0, 0)
            ml.AddList(msgTableErrors, 1)
        End If

        ' Add the Override Setpoints to the Setpoint List.
        PmcParams.Setpoints.AddRange(qtSetpoints)

        ' Build the Signal Gcm Parameter Setpoint Input Overrides
        StatusMessageStart("Loading and/or creating Gcm Parameter Setpoints Input Sheet for Signal System '" & qtSignal.DeviceName & "'", mlMarkers)
        SignalParameterSetpointFileName = SwFile.FileSpecCleanFileName(qtSignal.Name.Value) & " Gcm Parameter Setpoints.xls"
        mlResults = New SwMessageCollection
        errmsg = VeltaLiaCompilerAsdGcmToUnc.Setpoints.GenerateSignalGcmParameterSetpointsInputSheet(PmcParams, qtSignal, SignalParameterSetpointFileName, False, bGenerated, mlResults)
        qtSignal.FileManager.RefreshList()
        If errmsg <> String.Empty Then GoTo Done
        If bGenerated Then
            ml.AddMessage("Automatically created Gcm Parameter Setpoints Input Sheet for Signal System  '" & qtSignal.DeviceName & "'", SwMessageType.Information, 1, 0)
            If mlResults.Count > 0 Then ml.AddList(mlResults, 1)
        End If
        StatusMessageEnd(mlMarkers)

        qtSetpoints = LoadSetpointList(qtSignal, SignalParameterSetpointFileName, "Setpoints", errmsg)
        If qtSetpoints Is Nothing Then GoTo Done
        msgTableErrors = qtSetpoints.GetSetpointErrorMessages()
        If msgTableErrors.Count > 0 Then
            ml.AddMessage("There are errors in the GCM Parameter Setpoint Table for Signal system '" & qtSignal.Name.Value, SwMessageType.Error, 0, 0)
            ml.AddList(msgTableErrors, 1)
        End If

        PmcParams.Setpoints.AddRange(qtSetpoints)

        ' Build the Signal Gcm Output Override Setpoints when the Monitor Points lookup table is loaded.
        If qtSignal.SignalSystemManager.PmGenMonitorPointsLookupTable IsNot Nothing Then
            StatusMessageStart("Loading and/or creating Gcm Output Override Setpoints Input Sheet for Signal System '" & qtSignal.DeviceName & "'", mlMarkers)
            GcmNvOutputSetpointFileName = SwFile.FileSpecCleanFileName(qtSignal.Name.Value) & " Gcm Output Override Setpoints.xls"
            mlResults = New SwMessageCollection
            errmsg = VeltaLiaCompilerAsdGcmToUnc.Setpoints.GenerateSignalGcmOutputOverrideSetpointsInputSheet(PmcParams, qtSignal, GcmNvOutputSetpointFileName, False, bGenerated, mlResults)
            qtSignal.FileManager.RefreshList()
            If errmsg <> String.Empty Then GoTo Done
            If bGenerated Then
                ml.AddMessage("Automatically created Gcm Output Override Setpoints Input Sheet for Signal System  '" & qtSignal.DeviceName & "'", SwMessageType.Information, 1, 0)
                If mlResults.Count > 0 Then ml.AddList(mlResults, 1)
            End If
            StatusMessageEnd(mlMarkers)

            ' Add the Gcm Output Override Setpoints to the Setpoint List so it can be exported to the Excel spreadsheets when modified
            qtSetpoints = LoadSetpointList(qtSignal, GcmNvOutputSetpointFileName, "Setpoints", errmsg)
            If qtSetpoints Is Nothing Then GoTo Done
            msgTableErrors = qtSetpoints.GetSetpointErrorMessages()
            If msgTableErrors.Count > 0 Then
                ml.AddMessage("There are errors in the GCM Output Attribute Override Setpoint Table for Signal system '" & qtSignal.Name.Value, SwMessageType.Error, 0, 0)
                ml.AddList(msgTableErrors, 1)
            End If
            PmcParams.Setpoints.AddRange(qtSetpoints)
        End If

        ' This runs only after every sheet has loaded. Any earlier failure jumps past it.
        errmsg = qtSignal.SignalSystemManager.ClearMonitorFileBlockDatabasePmGenFields()
        If errmsg <> String.Empty Then GoTo Done

Done:
        ' The refresh picks up any sheet created before the failure or success that led here.
        qtSignal.FileManager.RefreshList()
        Return errmsg
    End Function
#End Region

#Region "Conversion and Compilation Methods"
    ''' <summary>
    ''' Copies the log buffer, archive, collection-mode and interval options from the network
    ''' container into a new LogParams.
    ''' </summary>
    Private Function GetLogParamsFromNetworkContainer() As LogParams
        Dim params As LogParams = New LogParams(String.Empty, 0, 0, "")
        params.BufferSize = PmcContainer.PmcLogBufferSize.Value
        params.ArchiveNearFull = PmcContainer.PmcLogArchiveNearFull.Value
        params.ArchiveDaily = PmcContainer.PmcLogArchiveDaily.Value
        params.ArchivePolled = PmcContainer.PmcLogArchivePolled.Value
        params.CollectionMode = PmcContainer.PmcLogCollectionMode.Value
        params.Interval = PmcContainer.PmcLogInterval.Value
        Return params
    End Function

    ''' <summary>Returns the archive options for trend logs from the network container</summary>
    Private Function GetTrendLogArchiveParamsFromNetworkContainer() As LogParams
        Dim params As LogParams = New LogParams(String.Empty, 0, 0, "")
        params.ArchiveNearFull = PmcContainer.PmcTrendBlockArchiveNearFull.Value
        params.ArchiveDaily = PmcContainer.PmcTrendBlockArchiveDaily.Value
        params.ArchivePolled = PmcContainer.PmcTrendBlockArchivePolled.Value
        Return params
    End Function

    ''' <summary>
    ''' Builds the conversion parameters from the flowchart's source and destination devices and the
    ''' project template, then runs the conversion.
    ''' </summary>
    Private Sub btnConvertProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConvertProject.Click
        Dim params As ConvertProjectParameters = New ConvertProjectParameters()
        Dim Node As VeltaLiaDeviceNode
        Dim NiagaraNode As VeltaLiaNiagaraDeviceNode

        ' Copy and convert the source devices into the convert project parameters.
        For Each Node In FlowchartSourceDeviceList
            ' The Signal check comes before the Gcm check. Only one Signal system is kept, so a
            ' later one replaces an earlier one. Devices that are neither kind are skipped.
            If Node.IsType(Of VeltaLiaSignalSystemNode)() Then
                params.Signal = New ConvertProjectSignalDevice(Node.CastTo(Of VeltaLiaSignalSystemNode))
            ElseIf Node.IsGcmDevice Then
                params.Gcms.Add(New ConvertProjectGcm(Node.CastToGcmDevice, 0, String.Empty, String.Empty))
            End If
        Next

        ' Copy and convert the destination devices into the convert project parameters.
        For Each NiagaraNode In FlowchartDestDeviceList
            ' Only one ES is kept, and a later one replaces an earlier one. Every other Niagara
            ' device is treated as a UNC.
            If NiagaraNode.NiagaraDeviceType.Value = VeltaLiaNiagaraDeviceType.ES Then
                params.Es = New ConvertProjectNiagaraDevice(NiagaraNode)
            Else
                params.Uncs.Add(New ConvertProjectNiagaraDevice(NiagaraNode))
            End If
        Next

        params.Template = New ConvertProjectTemplate()
        ' The template comes from the ini file named in the project container's template setting.
        params.Template.LoadFromIniFile(PmcContainer.PmcProjectTemplateName.Value)

        ConvertProject(params)
    End Sub

#End Region

End Class
End Namespace
