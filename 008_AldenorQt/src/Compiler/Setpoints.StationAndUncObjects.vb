' Turns setpoint definitions into Niagara station XML in two stages that share state through
' fields on each setpoint node. GenerateAsdDeviceSetpointsInUnc adds a Logic container to an ASD
' device's UNC XML, and GenerateSetpointInUnc places one APT or DPT block per setpoint in it,
' storing the block on the node. GenerateSetpointsInGxStation then builds SwAnalogSetpoint or
' SwBinarySetpoint objects, plus optional logs, in the graphics station and links them to those
' stored blocks, so the UNC stage must run first. The Gx helpers draw page widgets bound to the
' stored elements, and outcomes go to each node's report code and note.
Option Explicit On

Imports Aldenor.Types
Imports Aldenor.Qt.Types
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Gx
Imports Aldenor.Qt.Node.Setpoints
Imports Aldenor.Xml
Imports System.Drawing
Imports System.Xml

Namespace Compiler
    ''' <summary>
    ''' Groups the shared generation routines and their parameter classes; the class keeps no state
    ''' of its own.
    ''' </summary>
    Public Class Setpoints
        ''' <summary>
        ''' Style defaults for generated setpoints; the three Boolean flags are passed as the
        ''' default argument to each setpoint's own ValueBoolean calls.
        ''' </summary>
        Public Class SetpointStyle
            ''' <summary>
            ''' ColorArray returns these four colors in this order, and CreateGxTextForSetpoint
            ''' pairs them with mapping values 0 to 3.
            ''' </summary>
            Public ColorAuto As Color = Color.LightGreen
            Public ColorOverrideTimed As Color = Color.PeachPuff
            Public ColorOverrideForever As Color = Color.PaleVioletRed
            Public ColorTimer As Color = Color.LightBlue

            ''' <summary>
            ''' Copied unchanged into every analog and binary setpoint's params; zero is the
            ''' starting value.
            ''' </summary>
            Public ShowTimerCyclesTotal As Integer = 0
            Public ShowTimerCyclesOn As Integer = 0

            ''' <summary>
            ''' GenerateLog alone does not create a log: the compiler style's
            ''' PmcCreateLogsForSwSetpoints must also be true.
            ''' </summary>
            Public GenerateLog As Boolean = True
            Public AllowUserSet As Boolean = True
            Public AllowUserOverride As Boolean = True

            ''' <summary>
            ''' Builds a new four-element array on each call (Dim colors(3) gives indexes 0 to 3),
            ''' so a caller can change the array without changing the style; the order is Auto,
            ''' OverrideTimed, OverrideForever, Timer.
            ''' </summary>
            Public Function ColorArray() As Color()
                Dim colors(3) As Color

                colors(0) = Me.ColorAuto
                colors(1) = Me.ColorOverrideTimed
                colors(2) = Me.ColorOverrideForever
                colors(3) = Me.ColorTimer
                ColorArray = colors
            End Function
        End Class

        ''' <summary>
        ''' Inputs for GenerateSetpointAsGxBooleanInEs; X and Y are the heading's origin on the
        ''' page, and the switch image and value text are placed at fixed offsets from that point.
        ''' </summary>
        Public Class GenerateSetpointAsGxBooleanParams
            Public stationES As VeltaLiaNiagaraDeviceNode
            Public Setpoint As VeltaLiaSetpointNode

            ''' <summary>
            ''' Swid of an existing Gx page; the page is looked up by this value, and an unknown
            ''' swid ends generation with an error string.
            ''' </summary>
            Public GxPageSwid As String = String.Empty

            Public X As Integer
            Public Y As Integer

            Public HeadingText As String

            ''' <summary>
            ''' The image paths and size start as a switch on/off pair; the size is written as the
            ''' GxBoolean's size element.
            ''' </summary>
            Public ActiveImage As String = "/tridiumx/images/boolean/switchOn.gif"
            Public InactiveImage As String = "/tridiumx/images/boolean/switchOff.gif"
            Public ImageWidth As Integer = 64
            Public ImageHeight As Integer = 66

            ''' <summary>
            ''' Fills every field except the image settings, which keep their defaults unless the
            ''' caller sets them afterwards.
            ''' </summary>
            Public Sub New(ByVal stationES As VeltaLiaNiagaraDeviceNode, ByVal setpoint As VeltaLiaSetpointNode, ByVal strGxPageSwid As String, ByVal intX As Integer, ByVal intY As Integer, ByVal strHeadingText As String)
                Me.stationES = stationES
                Me.Setpoint = setpoint
                Me.GxPageSwid = strGxPageSwid
                Me.X = intX
                Me.Y = intY
                Me.HeadingText = strHeadingText
            End Sub
        End Class

        ''' <summary>
        ''' Walks every setpoint in pmcParams and, for each one it generates, creates a Sw setpoint
        ''' object (and optionally a log) in a per-page container of the graphics station, then
        ''' links it to the APT or DPT block recorded by GenerateSetpointInUnc. A non-Nothing qtGcm
        ''' limits the GCM-based types to setpoints of that GCM. Results are written only to each
        ''' setpoint's report code and note.
        ''' </summary>
        Public Shared Function GenerateSetpointsInGxStation(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal stationGx As VeltaLiaNiagaraDeviceNode, ByVal qtGcm As VeltaLiaGcmDeviceNode) As String
            Dim strMessage As String = String.Empty
            Dim blnAsWritable As Boolean
            Dim cursorGx As SwCursor
            Dim setpoint As VeltaLiaSetpointNode
            Dim setpointContainerPath As String
            Dim xmlSetpointContainer As XmlElement
            Dim xmlBase As XmlElement
            Dim xmlLogES As XmlElement
            Dim xmlLogGx As XmlElement
            Dim qtGcmDevice As VeltaLiaDeviceNode
            Dim gcmBlock As VeltaLiaAsdBlockNode
            Dim aGxParams As VeltaLiaNiagaraXmlFile.Aldenor.Sw.SwAnalogSetpointParams
            Dim qtUnitsEntry As VeltaLiaEngineeringUnitsTableEntry
            Dim xmlSwAnalogSetpointEs As XmlElement
            Dim aLogParams As VeltaLiaNiagaraXmlFile.Logs.LogParams
            Dim blnGenerateLog As Boolean
            Dim xmlSwBinarySetpointEs As XmlElement
            Dim bGxParams As VeltaLiaNiagaraXmlFile.Aldenor.Sw.SwBinarySetpointParams
            Dim bLogParams As VeltaLiaNiagaraXmlFile.Logs.LogParams

            ' Every early exit for one setpoint jumps to nextSetpoint, so a failure only sets that
            ' setpoint's report fields and the loop carries on with the next one.
            For Each setpoint In pmcParams.Setpoints

                ' Setpoints switched off are marked for review, and nothing is created for them.
                If Not setpoint.PmGenGenerate.Value Then
                    setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.ReviewSetpointNotGeneratedByRequest
                    setpoint.PmGenSetpointReportNote = "Not generated by request"

                Else
                    ' Reset for each setpoint so a path from an earlier iteration is never reused;
                    ' only the GCM branch below assigns it.
                    setpointContainerPath = String.Empty

                    'find GX Gcm block:
                    Select Case setpoint.SetpointType.Value
                        ' These types take their container from the GCM block's graph page root;
                        ' SetpointBinaryGx passes through without a lookup, and any other type is
                        ' reported as unknown.
                        Case VeltaLiaSetpointType.SetpointOverride, VeltaLiaSetpointType.SetpointGx, VeltaLiaSetpointType.SetpointBinaryOverride, VeltaLiaSetpointType.SetpointCommand, VeltaLiaSetpointType.SetpointVariable
                            qtGcmDevice = Nothing
                            Select Case setpoint.SetpointType.Value
                                Case VeltaLiaSetpointType.SetpointOverride, VeltaLiaSetpointType.SetpointGx, VeltaLiaSetpointType.SetpointCommand, VeltaLiaSetpointType.SetpointVariable
                                    'find corresponding UNC
                                    setpoint.Gcm = pmcParams.Gcms.FindByGcmName(setpoint.GcmName)
                                    If setpoint.Gcm Is Nothing Then
                                        setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.ErrorDataNotFound
                                        setpoint.PmGenSetpointReportNote = "Unable to find GCM " & setpoint.GcmName
                                        GoTo nextSetpoint

                                    ElseIf Not (qtGcm Is Nothing OrElse setpoint.Gcm Is qtGcm) Then
                                        GoTo nextSetpoint
                                    End If

                                    ' The block is matched on both its type and its name within
                                    ' that GCM's ASD block list.
                                    gcmBlock = setpoint.Gcm.AsdBlockList.FindByBlockTypeAndName(setpoint.GcmBlockType.Value, setpoint.GcmBlockName.Value)
                                    If gcmBlock Is Nothing Then
                                        setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.ErrorDataNotFound
                                        setpoint.PmGenSetpointReportNote = "Unable to find GCM Block " & setpoint.GcmBlockName.Value & ":" & setpoint.GcmBlockType.Value & ":" & setpoint.GcmBlockName.Value
                                        GoTo nextSetpoint

                                    ElseIf gcmBlock.GraphPageRootBlock Is Nothing Then
                                        setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.ErrorDataNotFound
                                        setpoint.PmGenSetpointReportNote = "Unable to find Page Root for block '" & gcmBlock.BlockTypeAndName & "' for setpoint " & setpoint.GcmBlockType.Value & ":" & setpoint.GcmBlockName.Value & "; If its on the MISC page, don't generate this setpoint"
                                        GoTo nextSetpoint
                                    End If

                                    ' Asks the station's parent-container cursors for the
                                    ' top-level Setpoints path, passing a new cursor built from
                                    ' fixed numbers, before the per-page child path is formed.
                                    setpointContainerPath = String.Concat(stationGx.StationName.Value, "/Setpoints")
                                    stationGx.StationManager.ParentContainerCursors.GetCursor(setpointContainerPath, New SwCursor(32, 16, 1400, 1400, 112, 48))

                                    setpointContainerPath = String.Concat(stationGx.StationName.Value, "/Setpoints/", VeltaLiaNiagaraXmlFile.Node.CleanNodeName(String.Concat(setpoint.Gcm.DeviceName, "_", gcmBlock.GraphPageRootBlock.BlockTypeAndName), "X_"))
                                    ' The path is Station/Setpoints/<GCM device>/<page root
                                    ' block>, each segment run through CleanNodeName with the
                                    ' prefix "X_", so setpoints whose blocks share a page root in
                                    ' the same GCM end up in one container.
                                    setpointContainerPath = String.Concat(stationGx.StationName.Value, "/Setpoints/", VeltaLiaNiagaraXmlFile.Node.CleanNodeName(setpoint.Gcm.DeviceName, "X_"), "/", VeltaLiaNiagaraXmlFile.Node.CleanNodeName(gcmBlock.GraphPageRootBlock.BlockTypeAndName, "X_"))

                                Case VeltaLiaSetpointType.SetpointBinaryOverride
                                    Stop

                                Case Else
                                    Stop
                            End Select

                        Case VeltaLiaSetpointType.SetpointBinaryGx

                        Case Else
                            ' The type's ToString text goes into the note so the unrecognised
                            ' value shows in the report.
                            setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.ErrorDataNotFound
                            setpoint.PmGenSetpointReportNote = "Unknown Setpoint Type '" & setpoint.SetpointType.ToString & "'"
                            GoTo nextSetpoint
                    End Select


                    ' Finds or creates the container node for the path in the station XML, passing
                    ' the parent-container cursors; a Nothing result is reported as a container
                    ' error and the setpoint is skipped.
                    xmlSetpointContainer = VeltaLiaNiagaraXmlFile.Container.GetContainerNodeAndEnsureExists(stationGx.StationManager.XmlStation, setpointContainerPath, stationGx.StationManager.ParentContainerCursors, "")
                    If xmlSetpointContainer Is Nothing Then
                        setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.ErrorUnableToCreateUncLogicContainer
                        setpoint.PmGenSetpointReportNote = "Unable to create container '" & setpointContainerPath & "' in Graphics Station"
                        GoTo nextSetpoint
                    End If

                    ' Sets the container to 1500 by 1500 on every pass, including when the
                    ' container already existed.
                    VeltaLiaNiagaraXmlFile.Node.SetSize(xmlSetpointContainer, 1500, 1500)
                    ' The cursor fetched for this path gives the position of the new objects, and
                    ' the MoveNext calls below advance it.
                    cursorGx = stationGx.StationManager.LogicContainerCursors.GetCursor(setpointContainerPath, Nothing)

                    ' Cleared so each create call below fills these output references afresh;
                    ' xmlLogGx stays Nothing when no log is made.
                    xmlBase = Nothing
                    xmlLogGx = Nothing

                    'create setpoint
                    Select Case setpoint.SetpointType.Value
                        ' blnAsWritable decides whether the Sw object also takes the UNC block's
                        ' AV or DV into its statusInput; when false the object is forced into
                        ' override and may offer a set-normal command. Override setpoints are
                        ' writable only when the current value is a pointer; a Gx setpoint is
                        ' writable when its current value string is empty and otherwise follows
                        ' the same pointer rule; Command and both binary types are not writable;
                        ' Variable always is.
                        Case VeltaLiaSetpointType.SetpointOverride
                            blnAsWritable = setpoint.CurrentValueIsPointer

                        Case VeltaLiaSetpointType.SetpointGx
                            If setpoint.CurrentValueString = String.Empty Then
                                blnAsWritable = True
                            Else
                                blnAsWritable = setpoint.CurrentValueIsPointer
                            End If

                        Case VeltaLiaSetpointType.SetpointCommand
                            blnAsWritable = False

                        Case VeltaLiaSetpointType.SetpointVariable
                            blnAsWritable = True

                        Case VeltaLiaSetpointType.SetpointBinaryOverride
                            blnAsWritable = False

                        Case VeltaLiaSetpointType.SetpointBinaryGx
                            blnAsWritable = False

                        Case Else
                            Stop
                    End Select

                    ' The data type, not the setpoint type, chooses between the analog and binary
                    ' object; an unmatched data type is reported with the GCM block type in the
                    ' note.
                    Select Case setpoint.DataType.Value
                        Case VeltaLiaEngineeringPointDataType.TypeAnalog
                            '------------------------------------------------------------------------------------------------------------------------------------
                            'generate SwAnalogSetpoint
                            aGxParams = New VeltaLiaNiagaraXmlFile.Aldenor.Sw.SwAnalogSetpointParams(setpoint.NiagaraName, cursorGx.XInt, cursorGx.YInt)
                            ' The current value seeds both the default input and the override
                            ' value, so the object starts at the same number in either mode.
                            aGxParams.DefaultInput = setpoint.CurrentValueDouble
                            aGxParams.OverrideValue = setpoint.CurrentValueDouble
                            aGxParams.ShowTimerCyclesTotal = pmcParams.SetpointStyle.ShowTimerCyclesTotal
                            aGxParams.ShowTimerCyclesOn = pmcParams.SetpointStyle.ShowTimerCyclesOn

                            ' Override entries are limited to the setpoint's own minimum and
                            ' maximum.
                            aGxParams.MinOverrideValue = setpoint.MinOverrideValue.Value
                            aGxParams.MaxOverrideValue = setpoint.MaxOverrideValue.Value

                            ' Non-writable setpoints are forced into override and get a "Set
                            ' Normal Value" command only when user set is allowed; writable
                            ' setpoints leave CommandTagSetDefaultValue as it was.
                            If Not blnAsWritable Then
                                If setpoint.PmGenAllowUserSet.ValueBoolean(pmcParams.SetpointStyle.AllowUserSet) Then
                                    aGxParams.CommandTagSetDefaultValue = "Set Normal Value"
                                End If
                                aGxParams.ForceIsOverrideToTrue = True
                            End If
                            ' SetCommandTags receives the default-value tag decided just above, so
                            ' the user-override tags are added alongside whatever set-normal tag
                            ' the params object now holds.
                            If setpoint.PmGenAllowUserOverride.ValueBoolean(pmcParams.SetpointStyle.AllowUserOverride) Then
                                aGxParams.SetCommandTags(aGxParams.CommandTagSetDefaultValue, "Set Override Value", "Clear Override", "Set Override Timer (Minutes)", "Set Override Forever")
                            End If

                            ' The compiler style gets the last say over the command tags before
                            ' the node is created.
                            pmcParams.PmcStyle.OverrideSwAnalogSetpointCommandTags(aGxParams)
                            ' The create call returns the object node and fills xmlBase with a
                            ' second element; units and precision below go to xmlBase, while the
                            ' links use the returned node.
                            xmlSwAnalogSetpointEs = VeltaLiaNiagaraXmlFile.Aldenor.Sw.CreateSwAnalogSetpointNode(xmlSetpointContainer, aGxParams, xmlBase)
                            setpoint.PmGenXmlSwAnalogSetpointEs = xmlSwAnalogSetpointEs

                            ' Units are optional: with no table entry no units are written, but
                            ' the precision is set in both cases.
                            qtUnitsEntry = setpoint.GetUnits(pmcParams.UnitsTable)
                            If Not qtUnitsEntry Is Nothing Then
                                VeltaLiaNiagaraXmlFile.Node.SetUnits(xmlBase, qtUnitsEntry.NiagaraEngUnitsEnum)
                            End If
                            VeltaLiaNiagaraXmlFile.Node.SetDecimalFormatPrecision(xmlBase, setpoint.Precision.Value)

                            'AddLog runtime to Setpoint
                            blnGenerateLog = setpoint.PmGenGenerateLog.ValueBoolean(pmcParams.SetpointStyle.GenerateLog) AndAlso pmcParams.PmcStyle.PmcCreateLogsForSwSetpoints
                            ' A log needs both the setpoint's own log flag, with the style's
                            ' GenerateLog as its default, and the compiler style's
                            ' PmcCreateLogsForSwSetpoints.
                            If blnGenerateLog Then
                                xmlLogES = Nothing

                                ' The log sits 176 to the right of the setpoint at the same Y and
                                ' takes the setpoint's name with an _Log suffix; e.g. a cursor at
                                ' (32,16) puts the setpoint at (32,16) and its log at (208,16).
                                aLogParams = New VeltaLiaNiagaraXmlFile.Logs.LogParams(setpoint.NiagaraName & "_Log", cursorGx.XInt + 176, cursorGx.YInt, "")
                                aLogParams.ArchiveNearFull = True
                                aLogParams.CollectionMode = VeltaLiaNiagaraXmlFile.Logs.LogCollectionMode.change_of_value
                                ' CreateAnalogLog returns the element kept as the setpoint's log
                                ' and fills xmlLogES with another, which receives the units and
                                ' precision.
                                xmlLogGx = VeltaLiaNiagaraXmlFile.Logs.CreateAnalogLog(xmlSetpointContainer, aLogParams, xmlLogES)
                                setpoint.PmGenXmlLogEs = xmlLogGx

                                If Not qtUnitsEntry Is Nothing Then
                                    VeltaLiaNiagaraXmlFile.Node.SetUnits(xmlLogES, qtUnitsEntry.NiagaraEngUnitsEnum)
                                End If
                                VeltaLiaNiagaraXmlFile.Node.SetDecimalFormatPrecision(xmlLogES, setpoint.Precision.Value)

                                ' Added to the station's links collection, feeding the setpoint's
                                ' statusOutput into the log's statusInput; the click URL is "/db"
                                ' followed by the log's swid and is read later by
                                ' CreateGxTextForSetpoint.
                                VeltaLiaNiagaraXmlFile.Links.AddNormalLink(stationGx.StationManager.XmlLinks, xmlLogGx, "statusInput", xmlSwAnalogSetpointEs, "statusOutput")
                                setpoint.PmGenHyperlinkOnClickUrl = "/db" & VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLogGx)
                            End If

                            ' Advances the cursor three positions per setpoint, whether or not a
                            ' log was made.
                            cursorGx.MoveNext()
                            cursorGx.MoveNext()
                            cursorGx.MoveNext()

                            ' PmGenXmlAptUnc is set by GenerateSetpointInUnc; if that has not run
                            ' for this setpoint, the object stays in the station unlinked and the
                            ' setpoint is reported as an error.
                            If setpoint.PmGenXmlAptUnc Is Nothing Then
                                setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.ErrorUncObjectNotFoundToLink
                                setpoint.PmGenSetpointReportNote = "Cannot link SwSetpoint object: APT does not exist in UNC"
                            Else
                                ' Smart links feed the Sw object's statusOutput into the APT's
                                ' OverrideValue and its IsOverride into IsOverridden; only
                                ' writable setpoints also feed the APT's AV back into the object's
                                ' statusInput.
                                VeltaLiaNiagaraXmlFile.Links.AddSmartLink(setpoint.PmGenXmlAptUnc, "OverrideValue", xmlSwAnalogSetpointEs, "statusOutput")
                                VeltaLiaNiagaraXmlFile.Links.AddSmartLink(setpoint.PmGenXmlAptUnc, "IsOverridden", xmlSwAnalogSetpointEs, "IsOverride")
                                If blnAsWritable Then
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlSwAnalogSetpointEs, "statusInput", setpoint.PmGenXmlAptUnc, "AV")
                                End If

                                ' The report tells override setpoints from constant ones by
                                ' blnAsWritable and records the swid of the created object.
                                If blnAsWritable Then
                                    setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.NormalOverrideSetpointGenerated
                                    setpoint.PmGenSetpointReportNote = "Setpoint (override logic value) generated in ES at " & VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlSwAnalogSetpointEs)
                                Else
                                    setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.NormalConstantSetpointGenerated
                                    setpoint.PmGenSetpointReportNote = "Setpoint (constant value) generated in ES at " & VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlSwAnalogSetpointEs)
                                End If
                            End If

                        Case VeltaLiaEngineeringPointDataType.TypeBinary
                            '------------------------------------------------------------------------------------------------------------------------------------
                            'generate SwBinarySetpoint

                            bGxParams = New VeltaLiaNiagaraXmlFile.Aldenor.Sw.SwBinarySetpointParams(setpoint.NiagaraName, cursorGx.XInt, cursorGx.YInt)
                            ' Mirrors the analog branch with Boolean values; there are no minimum
                            ' and maximum limits, and active and inactive text take the place of
                            ' units.
                            bGxParams.DefaultInput = setpoint.CurrentValueBoolean
                            bGxParams.OverrideValue = setpoint.CurrentValueBoolean
                            bGxParams.ShowTimerCyclesTotal = pmcParams.SetpointStyle.ShowTimerCyclesTotal
                            bGxParams.ShowTimerCyclesOn = pmcParams.SetpointStyle.ShowTimerCyclesOn

                            If Not blnAsWritable Then
                                If setpoint.PmGenAllowUserSet.ValueBoolean(pmcParams.SetpointStyle.AllowUserSet) Then
                                    ' The set-normal command becomes two tags, labelled with the
                                    ' setpoint's active and inactive text.
                                    bGxParams.CommandTagSetDefaultActive = setpoint.ActiveText.Value
                                    bGxParams.CommandTagSetDefaultInactive = setpoint.InactiveText.Value
                                End If
                                bGxParams.ForceIsOverrideToTrue = True
                            End If
                            If setpoint.PmGenAllowUserOverride.ValueBoolean(pmcParams.SetpointStyle.AllowUserOverride) Then
                                ' e.g. ActiveText "On" and InactiveText "Off" give "Override to
                                ' On" and "Override to Off" alongside the clear and timer
                                ' commands.
                                bGxParams.SetCommandTags(bGxParams.CommandTagSetDefaultActive, bGxParams.CommandTagSetDefaultInactive, "Override to " & setpoint.ActiveText.Value, "Override to " & setpoint.InactiveText.Value, "Clear Override", "Set Override Timer (Minutes)", "Set Override Forever")
                            End If

                            pmcParams.PmcStyle.OverrideSwBinarySetpointCommandTags(bGxParams)
                            xmlSwBinarySetpointEs = VeltaLiaNiagaraXmlFile.Aldenor.Sw.CreateSwBinarySetpointNode(xmlSetpointContainer, bGxParams, xmlBase)
                            setpoint.PmGenXmlSwBinarySetpointEs = xmlSwBinarySetpointEs
                            ' The active and inactive text are written to xmlBase, the second
                            ' element filled by the create call.
                            VeltaLiaNiagaraXmlFile.Node.SetActiveInactiveText(xmlBase, setpoint.ActiveText.Value, setpoint.InactiveText.Value)

                            'AddLog runtime to Setpoint
                            blnGenerateLog = setpoint.PmGenGenerateLog.ValueBoolean(pmcParams.SetpointStyle.GenerateLog) AndAlso pmcParams.PmcStyle.PmcCreateLogsForSwSetpoints
                            If blnGenerateLog Then
                                xmlLogES = Nothing
                                bLogParams = New VeltaLiaNiagaraXmlFile.Logs.LogParams(setpoint.NiagaraName & "_Log", cursorGx.XInt + 176, cursorGx.YInt, "")
                                bLogParams.ArchiveNearFull = True
                                bLogParams.CollectionMode = VeltaLiaNiagaraXmlFile.Logs.LogCollectionMode.change_of_value
                                ' Same placement and naming as the analog log; CreateBinaryLog
                                ' fills xmlLogES, which receives the active and inactive text
                                ' instead of units.
                                xmlLogGx = VeltaLiaNiagaraXmlFile.Logs.CreateBinaryLog(xmlSetpointContainer, bLogParams, xmlLogES)
                                setpoint.PmGenXmlLogEs = xmlLogGx
                                VeltaLiaNiagaraXmlFile.Node.SetActiveInactiveText(xmlLogES, setpoint.ActiveText.Value, setpoint.InactiveText.Value)

                                VeltaLiaNiagaraXmlFile.Links.AddNormalLink(stationGx.StationManager.XmlLinks, xmlLogGx, "statusInput", xmlSwBinarySetpointEs, "statusOutput")
                                setpoint.PmGenHyperlinkOnClickUrl = "/db" & VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlLogGx)
                            End If

                            cursorGx.MoveNext()
                            cursorGx.MoveNext()
                            cursorGx.MoveNext()

                            ' The binary object links to the DPT recorded by
                            ' GenerateSetpointInUnc, using DV where the analog branch uses AV.
                            If setpoint.PmGenXmlDptUnc Is Nothing Then
                                setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.ErrorUncObjectNotFoundToLink
                                setpoint.PmGenSetpointReportNote = "Cannot link SwSetpoint object: DPT does not exist in UNC"
                            Else
                                VeltaLiaNiagaraXmlFile.Links.AddSmartLink(setpoint.PmGenXmlDptUnc, "OverrideValue", xmlSwBinarySetpointEs, "statusOutput")
                                VeltaLiaNiagaraXmlFile.Links.AddSmartLink(setpoint.PmGenXmlDptUnc, "IsOverridden", xmlSwBinarySetpointEs, "IsOverride")
                                If blnAsWritable Then
                                    VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlSwBinarySetpointEs, "statusInput", setpoint.PmGenXmlDptUnc, "DV")
                                End If

                                If blnAsWritable Then
                                    setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.NormalOverrideSetpointGenerated
                                    setpoint.PmGenSetpointReportNote = "Setpoint (override logic value) generated in ES at " & VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlSwBinarySetpointEs)
                                Else
                                    setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.NormalConstantSetpointGenerated
                                    setpoint.PmGenSetpointReportNote = "Setpoint (constant value) generated in ES at " & VeltaLiaNiagaraXmlFile.Node.GetSwid(xmlSwBinarySetpointEs)
                                End If
                            End If

                        Case Else
                            setpoint.PmGenSetpointReportCode = VeltaLiaCompilerReportCodes.SetpointReportCode.ErrorDataNotFound
                            setpoint.PmGenSetpointReportNote = "Unexpected Setpoint GCM Block Type '" & setpoint.GcmBlockType.Value & "'"
                    End Select

                End If
nextSetpoint:
            Next

            Return strMessage
        End Function

        ''' <summary>
        ''' Draws a switch image, a heading and a value text on an existing Gx page, binding the
        ''' switch and the value to the binary Sw setpoint stored on the node. It returns an empty
        ''' string on success and an error text only when the page swid is not found.
        ''' GenerateSetpointsInGxStation must have created the binary setpoint first, since both UI
        ''' links use PmGenXmlSwBinarySetpointEs.
        ''' </summary>
        Public Shared Function GenerateSetpointAsGxBooleanInEs(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal genParams As GenerateSetpointAsGxBooleanParams) As String
            Dim strError As String = String.Empty
            Dim xmlGxPage As XmlElement
            Dim xmlGxBoolean As XmlElement
            Dim xmlBase, xmlBinding As XmlElement
            Dim xmlGxHeading, xmlGxValue As XmlElement

            ' The page is searched by swid across the whole station document.
            xmlGxPage = VeltaLiaNiagaraXmlFile.Document.FindNodeBySwid(genParams.stationES.StationManager.XmlDocument, genParams.GxPageSwid)
            If xmlGxPage Is Nothing Then
                strError = "Unable to find GxPage '" & genParams.GxPageSwid & "'"
                Return strError
            End If

            xmlBase = Nothing
            ' Positions relative to genParams X,Y: switch at (+48,+21), heading at (0,0) sized 160
            ' by 20, value at (+32,+85) sized 100 by 20; e.g. X=100, Y=200 puts the switch at
            ' (148,221) and the value at (132,285).
            xmlGxBoolean = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlGxPage, "GxBoolean_" & genParams.Setpoint.NiagaraName, "tridium.gx.GxBoolean", "coreRuntime", genParams.X + 48, genParams.Y + 21, String.Empty, xmlBase)
            VeltaLiaNiagaraXmlFile.Node.AppendSizeElement(xmlBase, genParams.ImageWidth, genParams.ImageHeight)
            ' Each image is a child element holding a url child; xmlBinding is reused for the
            ' second image.
            xmlBinding = SwXml.CreateChildElementNode(xmlBase, "activeImage")
            SwXml.SetChildNodeText(xmlBinding, "url", genParams.ActiveImage, True)
            xmlBinding = SwXml.CreateChildElementNode(xmlBase, "inactiveImage")
            SwXml.SetChildNodeText(xmlBinding, "url", genParams.InactiveImage, True)
            ' When a log was made, the switch gets an on-click hyperlink to the log element.
            If Not genParams.Setpoint.PmGenXmlLogEs Is Nothing Then
                VeltaLiaNiagaraXmlFile.Node.AppendHyperlinkOnClickElement(xmlBase, genParams.Setpoint.PmGenXmlLogEs)
            End If
            VeltaLiaNiagaraXmlFile.Links.AddUiLink(genParams.Setpoint.PmGenXmlSwBinarySetpointEs, "statusOutput", xmlGxBoolean, "binding")

            ' xmlBase is reused as the output of each create call, so the font and color calls
            ' that follow apply to the heading only.
            xmlGxHeading = VeltaLiaNiagaraXmlFile.Gx.CreateGxTextObject(xmlGxPage, "GxText_" & genParams.Setpoint.NiagaraName & "_Heading", genParams.X, genParams.Y, 160, 20, genParams.HeadingText, xmlBase)
            VeltaLiaNiagaraXmlFile.Node.AppendFontElement(xmlBase, "Helvetica", 14, True, False)
            VeltaLiaNiagaraXmlFile.Node.AppendColorElement(xmlBase, "foregroundColor", System.Drawing.Color.FromArgb(&HFF, &H0, &H33))

            ' The value text starts empty; its content comes through the UI link to the setpoint's
            ' statusOutput.
            xmlGxValue = VeltaLiaNiagaraXmlFile.Gx.CreateGxTextObject(xmlGxPage, "GxText_" & genParams.Setpoint.NiagaraName & "_Value", genParams.X + 32, genParams.Y + 85, 100, 20, String.Empty, xmlBase)
            VeltaLiaNiagaraXmlFile.Links.AddUiLink(genParams.Setpoint.PmGenXmlSwBinarySetpointEs, "statusOutput", xmlGxValue, "binding")
            Return strError
        End Function

        ''' <summary>
        ''' Builds an SwGxText box for a setpoint on a given page, colors its background from the
        ''' setpoint state through a four-entry mapping, and binds it to the setpoint's output,
        ''' timer visibility and remaining override time. The compiler style may change the text
        ''' params before creation. The returned base element carries the links, while the mapping
        ''' and the hyperlink go on the text object element.
        ''' </summary>
        Public Shared Function CreateGxTextForSetpoint(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal xmlGxPage As XmlElement, ByVal setpoint As VeltaLiaSetpointNode, ByVal paramsGxText As VeltaLiaNiagaraXmlFile.Gx.GxTextParams) As XmlElement
            Dim xmlGxText, xmlBase, xmlSetpoint As XmlElement
            Dim intMappingValues As Integer()

            xmlGxText = Nothing
            ' The class is set before the style override runs.
            paramsGxText.Class = "tridiumx.aldenor.sw.SwGxText"
            pmcParams.PmcStyle.OverrideGxTextBoxSpParams(paramsGxText)
            ' Writes the box's back color into the shared style, so mapping value 0 below, and any
            ' later call that reads ColorArray, uses that color.
            pmcParams.SetpointStyle.ColorAuto = paramsGxText.BackColor

            ' Returns the base element and fills xmlGxText with the text object element.
            xmlBase = VeltaLiaNiagaraXmlFile.Gx.CreateGxTextObject(xmlGxPage, paramsGxText, xmlGxText)

            ' Values 0 to 3 pair with the Auto, OverrideTimed, OverrideForever and Timer colors;
            ' e.g. a bound state of 2 selects ColorOverrideForever.
            intMappingValues = New Integer() {0, 1, 2, 3}
            VeltaLiaNiagaraXmlFile.Node.AppendMappingColors(xmlGxText, intMappingValues, pmcParams.SetpointStyle.ColorArray, "mapping")

            xmlSetpoint = setpoint.PmGenXmlSwSetpointEs
            ' Without a stored Sw setpoint the box is created unbound.
            If Not xmlSetpoint Is Nothing Then
                VeltaLiaNiagaraXmlFile.Links.AddUiLink(xmlSetpoint, "statusOutput", xmlBase, "binding")
                VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlBase, "boundBackgroundColor", xmlSetpoint, "state")
                VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlBase, "boundShowTimer", xmlSetpoint, "IsTimeVisible")
                VeltaLiaNiagaraXmlFile.Links.AddSmartLink(xmlBase, "boundTimeRemaining", xmlSetpoint, "OverrideTimeRemaining")
            End If
            ' The URL is the "/db" log link set in GenerateSetpointsInGxStation; an empty URL adds
            ' no hyperlink.
            If setpoint.PmGenHyperlinkOnClickUrl <> String.Empty Then
                VeltaLiaNiagaraXmlFile.Node.AppendHyperlinkOnClickElement(xmlGxText, setpoint.PmGenHyperlinkOnClickUrl)
            End If

            CreateGxTextForSetpoint = xmlBase
        End Function


        ''' <summary>
        ''' Creates a Logic container at (intX,intY) in the device's UNC XML and places one APT or
        ''' DPT there for each of that ASD device's setpoints, each below the previous one. A device
        ''' with no setpoints gets no container. The message collection is created here and returned
        ''' as built.
        ''' </summary>
        Public Shared Function GenerateAsdDeviceSetpointsInUnc(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal device As VeltaLiaDeviceNode, ByVal intX As Integer, ByVal intY As Integer) As SwMessageCollection
            Dim deviceSetpoints As VeltaLiaSetpointList
            Dim setpoint As VeltaLiaSetpointNode
            Dim params As VeltaLiaNiagaraXmlFile.Container.ContainerNodeParams
            Dim msgs As New SwMessageCollection
            Dim uncL As VeltaLiaNiagaraDeviceNode
            Dim domXmlLogicContainer As XmlElement
            Dim xmlBaseLogic As XmlElement
            Dim cursorLogic As SwCursor

            deviceSetpoints = pmcParams.Setpoints.FindAsdDeviceSetpoints(device.DeviceName)
            If deviceSetpoints.Count = 0 Then
                GoTo exit_function
            End If


            ' The UNC station is found by the device's UNC XML element; its logic cursors are
            ' keyed by container element.
            uncL = pmcParams.Uncs.FindByXml(device.PmGenUncDeviceXml)
            params = New VeltaLiaNiagaraXmlFile.Container.ContainerNodeParams("Logic", intX, intY, 1500, 1500)
            xmlBaseLogic = Nothing
            domXmlLogicContainer = VeltaLiaNiagaraXmlFile.Container.CreateContainerNode(device.PmGenUncDeviceXml, params, xmlBaseLogic)

            cursorLogic = New SwCursor(64, 16, 1300, 1300, 96, 96, , 16, 0)
            ' The cursor returned for this container replaces the one built just above and is
            ' advanced by each GenerateSetpointInUnc call.
            cursorLogic = uncL.StationManager.LogicContainerCursors.GetCursor(domXmlLogicContainer, cursorLogic)

            For Each setpoint In deviceSetpoints
                GenerateSetpointInUnc(pmcParams, setpoint, domXmlLogicContainer, cursorLogic)
            Next

exit_function:
            GenerateAsdDeviceSetpointsInUnc = msgs
        End Function

        ''' <summary>
        ''' Adds one APT (analog) or DPT (binary) GCM block for a setpoint at the cursor position,
        ''' seeds its default and last override values from the current value, and stores the block
        ''' on the node for GenerateSetpointsInGxStation to link to. Disabled setpoints are skipped
        ''' with an empty string.
        ''' </summary>
        Private Shared Function GenerateSetpointInUnc(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal setpoint As VeltaLiaSetpointNode, ByVal xmlLogicContainer As XmlElement, ByVal cursorLogic As SwCursor) As String
            Dim strMessage As String = String.Empty
            Dim refParams As VeltaLiaNiagaraXmlFile.Aldenor.Gcm.GcmBlockParams
            Dim gcmEngUnitsEntry As VeltaLiaEngineeringUnitsTableEntry

            If Not setpoint.PmGenGenerate.Value Then
                Return String.Empty
            End If

            Select Case setpoint.DataType.Value
                Case VeltaLiaEngineeringPointDataType.TypeAnalog
                    'APT in Equipment Container in GCM:
                    refParams = New VeltaLiaNiagaraXmlFile.Aldenor.Gcm.GcmBlockParams(VeltaLiaNiagaraXmlFile.Node.CleanNodeName(setpoint.SetpointName, "X_"), "APT", cursorLogic.XInt, cursorLogic.YInt, "")
                    ' The block is named from the setpoint name cleaned with the "X_" prefix;
                    ' CreateGcmBlock returns the block and fills blockBase, where all the values
                    ' below are written.
                    Dim blockBase As XmlElement = Nothing
                    Dim gcmBaseSetpointAPT As XmlElement = VeltaLiaNiagaraXmlFile.Aldenor.Gcm.CreateGcmBlock(xmlLogicContainer, refParams, blockBase)
                    ' Moves the cursor by the block's height plus 32, e.g. a block 80 high moves
                    ' it 112, so the next block does not overlap this one.
                    cursorLogic.MoveNext(VeltaLiaNiagaraXmlFile.Node.NodeHeight(gcmBaseSetpointAPT, False) + 32)

                    ' Doubles are written with the invariant culture so the decimal separator is a
                    ' period on any machine; e.g. 21.5 stays "21.5", not "21,5".
                    SwXml.SetChildNodeText(blockBase, "defaultAINP", setpoint.CurrentValueDouble.ToString(Global.System.Globalization.CultureInfo.InvariantCulture), True)
                    SwXml.SetChildNodeText(blockBase, "defaultDFTAV", setpoint.CurrentValueDouble.ToString(Global.System.Globalization.CultureInfo.InvariantCulture), True)

                    gcmEngUnitsEntry = setpoint.GetUnits(pmcParams.UnitsTable)
                    If Not gcmEngUnitsEntry Is Nothing Then
                        VeltaLiaNiagaraXmlFile.Node.SetUnits(blockBase, gcmEngUnitsEntry.NiagaraEngUnitsEnum)
                    End If
                    VeltaLiaNiagaraXmlFile.Node.SetDecimalFormatPrecision(blockBase, setpoint.Precision.Value)

                    ' The block starts overridden with the current value as its last override, and
                    ' HoldOverrideValue follows the compiler-wide AptDptHoldOverride as lowercase
                    ' text, e.g. True becomes "true".
                    SwXml.SetChildNodeText(blockBase, "HoldOverrideValue", pmcParams.AptDptHoldOverride.ToString.ToLower, True)
                    SwXml.SetChildNodeText(blockBase, "LastIsOverridden", "true", True)
                    SwXml.SetChildNodeText(blockBase, "LastOverrideValue", setpoint.CurrentValueDouble.ToString(Global.System.Globalization.CultureInfo.InvariantCulture), True)

                    ' Stored for GenerateSetpointsInGxStation, which reports
                    ' ErrorUncObjectNotFoundToLink when it is missing.
                    setpoint.PmGenXmlAptUnc = gcmBaseSetpointAPT

                Case VeltaLiaEngineeringPointDataType.TypeBinary
                    'DPT in Equipment Container in GCM:
                    refParams = New VeltaLiaNiagaraXmlFile.Aldenor.Gcm.GcmBlockParams(VeltaLiaNiagaraXmlFile.Node.CleanNodeName(setpoint.SetpointName, "X_"), "DPT", cursorLogic.XInt, cursorLogic.YInt, "")
                    Dim blockBase As XmlElement = Nothing
                    Dim gcmBaseSetpointDPT As XmlElement = VeltaLiaNiagaraXmlFile.Aldenor.Gcm.CreateGcmBlock(xmlLogicContainer, refParams, blockBase)
                    cursorLogic.MoveNext(VeltaLiaNiagaraXmlFile.Node.NodeHeight(gcmBaseSetpointDPT, False) + 32)

                    ' Booleans are written as lowercase "true" or "false", since Boolean.ToString
                    ' gives "True" or "False".
                    SwXml.SetChildNodeText(blockBase, "defaultDINP", setpoint.CurrentValueBoolean.ToString.ToLower, True)
                    SwXml.SetChildNodeText(blockBase, "defaultDFTDV", setpoint.CurrentValueBoolean.ToString.ToLower, True)

                    VeltaLiaNiagaraXmlFile.Node.SetActiveInactiveText(blockBase, setpoint.ActiveText.Value, setpoint.InactiveText.Value)

                    SwXml.SetChildNodeText(blockBase, "HoldOverrideValue", pmcParams.AptDptHoldOverride.ToString.ToLower, True)
                    SwXml.SetChildNodeText(blockBase, "LastIsOverridden", "true", True)
                    SwXml.SetChildNodeText(blockBase, "LastOverrideValue", setpoint.CurrentValueBoolean.ToString.ToLower, True)

                    ' Stored for the binary branch of GenerateSetpointsInGxStation, which links
                    ' its Sw object to this DPT.
                    setpoint.PmGenXmlDptUnc = gcmBaseSetpointDPT

                Case VeltaLiaEngineeringPointDataType.TypeIndex
                    Stop

                Case Else
                    Stop
            End Select

            Return strMessage
        End Function

    End Class

End Namespace
