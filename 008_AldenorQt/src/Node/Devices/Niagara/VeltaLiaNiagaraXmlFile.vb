' Helpers for working with Niagara station XML: default module release versions, class-name
' strings for station node types, a cached set of XML fragments loaded from an embedded resource,
' cleanup of exported XML files, element lookup by slash-separated swid path, and swid string
' rewriting. Cleanup picks one of two paths by file size: an in-memory regex pass for small files
' or a two-line streaming pass for large ones. Both paths collapse an empty element whose closing
' tag sits on the next line and run each result through the same character replacement. The
' fragment cache and the default versions object are shared static state seen by every caller.
Imports System.Xml
Imports Aldenor.Conversion
Imports Aldenor.IO
Imports Aldenor.Math
Imports Aldenor.Types
Imports Aldenor.Xml
Imports System.Text.RegularExpressions
Namespace Node.Devices.Niagara
    Public Partial Class VeltaLiaNiagaraXmlFile
        ''' <summary>
        ''' Holds one release-version string per module, with field initializers giving the
        ''' defaults; instances are mutable, so callers may override individual versions.
        ''' </summary>
        Public Class ModuleReleaseVersions
            Public coreRuntime As String = "2.301.514.v1"
            Public ibsAsd As String = "2.301.514.v1"
            Public bacnet As String = "2.301.514.v1"
            Public aldenor As String = "2.302.515g.v1"
            Public gcm As String = "2.304.514g.v1"
            Public lonworks As String = "2.301.514.v1"
            Public ibsLcm As String = "2.302.515g.v1"
            Public programLib As String = "2.301.514"

            ''' <summary>
            ''' Matches the module name case-insensitively; any name not listed falls back to the
            ''' coreRuntime version instead of failing, e.g. "BACNET" returns bacnet but "foo"
            ''' returns coreRuntime. strModuleName must not be Nothing, since ToLower is called on
            ''' it.
            ''' </summary>
            Public Function GetReleaseVersion(ByVal strModuleName As String) As String
                Select Case strModuleName.ToLower
                    Case "coreruntime" : Return coreRuntime
                    Case "ibsasd" : Return ibsAsd
                    Case "bacnet" : Return bacnet
                    Case "programlib" : Return programLib
                    Case "aldenor" : Return aldenor
                    Case "gcm" : Return gcm
                    Case "ibslcm" : Return ibsLcm
                    Case "lonworks" : Return lonworks
                    ' An unknown module silently gets the core runtime version, so a misspelled
                    ' name gives a plausible but possibly wrong version.
                    Case Else : Return coreRuntime
                End Select
            End Function

            ''' <summary>
            ''' A single shared instance created once per process; GetDefaults hands out this same
            ''' object, so any field changed through it is seen by all later callers.
            ''' </summary>
            Private Shared mvarDefaultVersions As New ModuleReleaseVersions

            Public Shared Function GetDefaults() As ModuleReleaseVersions
                Return mvarDefaultVersions
            End Function
        End Class
        ''' <summary>
        ''' Groups the fully qualified class-name strings by module, so code that builds or inspects
        ''' station XML can compare or emit type names without literal strings.
        ''' </summary>
        Public Class NiagaraClassNames
            Public Class coreRuntime
                Public Const AnalogInputNode As String = "tridium.control.AnalogInputNode"
                Public Const AnalogOutputNode As String = "tridium.control.AnalogOutputNode"
                Public Const BinaryInputNode As String = "tridium.control.BinaryInputNode"
                Public Const BinaryOutputNode As String = "tridium.control.BinaryOutputNode"
                Public Const MultistateInputNode As String = "tridium.control.MultistateInputNode"
                Public Const ContainerNode As String = "tridium.containers.ContainerNode"
                Public Const PollAlwaysContainer As String = "tridium.containers.PollAlwaysContainer"
                Public Const PollOnDemandContainer As String = "tridium.containers.PollOnDemandContainer"
                Public Const GxPageNode As String = "tridium.containers.GxPageNode"
                Public Const LogicBundleNode As String = "tridium.containers.BundleNode"
                Public Const CompositeNode As String = "tridium.containers.CompositeNode"
                Public Const ProgramNode As String = "tridium.apps.ProgramNode"
                Public Const ScheduleNode As String = "tridium.apps.ScheduleNode"
                Public Const CalendarNode As String = "tridium.apps.CalendarNode"
                Public Const AnalogLogNode As String = "tridium.apps.AnalogLogNode"
                Public Const BinaryLogNode As String = "tridium.apps.BinaryLogNode"
                Public Const MultistateLogNode As String = "tridium.apps.MultistateLogNode"
                Public Const StringLogNode As String = "tridium.apps.StringLogNode"
                Public Const LogicNode As String = "tridium.control.LogicNode"
                Public Const GxImage As String = "tridium.gx.GxImage"
                Public Const GxText As String = "tridium.gx.GxText"
                Public Const GxFloat As String = "tridium.gx.GxFloat"
                Public Const GxBarGraph As String = "tridium.gx.GxBarGraph"
            End Class

            Public Class programLib
                Public Const FlexAnalog As String = "tridiumx.programlib.control.FlexAnalogNode"
                Public Const FlexBoolean As String = "tridiumx.programlib.control.FlexBooleanNode"
            End Class
            Public Class Asd
                Public Const AsdService As String = "tridiumx.ibsAsd.IbsAsdService"
                Public Const AsdNetwork As String = "tridiumx.ibsAsd.containers.IbsAsdNetwork"
                Public Const Psi As String = "tridiumx.ibsAsd.devices.psi.IbsAsdPSI"
                Public Const Zone2 As String = "tridiumx.ibsAsd.devices.zone2.IbsAsdZone2"
                Public Const Pem As String = "tridiumx.ibsAsd.devices.pem.IbsAsdPEM"
                Public Const Flow2 As String = "tridiumx.ibsAsd.devices.flow2.IbsAsdFlow2"
                Public Const Lim As String = "tridiumx.ibsAsd.devices.lim.IbsAsdLIM"
                Public Const MnFlow As String = "tridiumx.ibsAsd.devices.mnFlow.IbsAsdMnFlow"
                Public Const MN2k As String = "tridiumx.ibsAsd.devices.mn2k.IbsAsdMN2k"
                Public Const MnHpfc As String = "tridiumx.ibsAsd.devices.mnhpfc.IbsAsdMnHPFC"
                Public Const SGRP2 As String = "tridiumx.ibsAsd.groupControl.sgrp2.IbsAsdSGRP2"
                Public Const BlockOutput As String = "tridiumx.ibsAsd.devices.BlockOutput"

                ''' <summary>
                ''' Each *Objects helper builds a class name by appending the node name to the
                ''' device's objects package, e.g. Zone2Objects("Setpoint") gives
                ''' "tridiumx.ibsAsd.devices.zone2.objects.Setpoint"; the name is not checked.
                ''' </summary>
                Public Shared Function Zone2Objects(ByVal strNodeName As String) As String
                    Return "tridiumx.ibsAsd.devices.zone2.objects." & strNodeName
                End Function
                Public Shared Function PemObjects(ByVal strNodeName As String) As String
                    Return "tridiumx.ibsAsd.devices.pem.objects." & strNodeName
                End Function
                Public Shared Function Flow2Objects(ByVal strNodeName As String) As String
                    Return "tridiumx.ibsAsd.devices.flow2.objects." & strNodeName
                End Function
                Public Shared Function LimObjects(ByVal strNodeName As String) As String
                    Return "tridiumx.ibsAsd.devices.lim.objects." & strNodeName
                End Function
                Public Shared Function MnFlowObjects(ByVal strNodeName As String) As String
                    Return "tridiumx.ibsAsd.devices.mnFlow.objects." & strNodeName
                End Function
                Public Shared Function MN2kObjects(ByVal strNodeName As String) As String
                    Return "tridiumx.ibsAsd.devices.mn2k.objects." & strNodeName
                End Function
                Public Shared Function SGRP2Objects(ByVal strNodeName As String) As String
                    Return "tridiumx.ibsAsd.groupControl.sgrp2.objects." & strNodeName
                End Function
            End Class
            Public Class Lcm
                Public Const LcmService As String = "tridiumx.ibsLcm.IbsLcmService"
                Public Const LcmBusNetwork As String = "tridiumx.ibsLcm.containers.LcmBusNetwork"
                Public Const LcmDevice As String = "tridiumx.ibsLcm.devices.LcmDevice"
                Public Const SgcmAnalog As String = "tridiumx.ibsLcm.mailboxes.SGCMAnalog"
                Public Const SgcmBoolean As String = "tridiumx.ibsLcm.mailboxes.SGCMBoolean"
                Public Const RlcmAnalog As String = "tridiumx.ibsLcm.mailboxes.RLCMAnalog"
                Public Const RlcmBoolean As String = "tridiumx.ibsLcm.mailboxes.RLCMBoolean"
                Public Const GenericAI As String = "tridiumx.ibsLcm.blocks.LcmGenericAI"
                Public Const GenericAO As String = "tridiumx.ibsLcm.blocks.LcmGenericAO"
                Public Const GenericBI As String = "tridiumx.ibsLcm.blocks.LcmGenericBI"
                Public Const GenericBO As String = "tridiumx.ibsLcm.blocks.LcmGenericBO"
                Public Const AnalogCmd As String = "tridiumx.ibsLcm.blocks.LcmAnalogCmd"
                Public Const BinaryCmd As String = "tridiumx.ibsLcm.blocks.LcmBinaryCmd"
                Public Const AvParam As String = "tridiumx.ibsLcm.blocks.LcmAvParam"
                Public Const DvParam As String = "tridiumx.ibsLcm.blocks.LcmDvParam"
                Public Const DateParam As String = "tridiumx.ibsLcm.blocks.LcmDateParam"
                Public Const EnumParam As String = "tridiumx.ibsLcm.blocks.LcmEnumParam"
                Public Const IntParam As String = "tridiumx.ibsLcm.blocks.LcmIntParam"
                Public Const StringParam As String = "tridiumx.ibsLcm.blocks.LcmStringParam"
                Public Const TimeParam As String = "tridiumx.ibsLcm.blocks.LcmTimeParam"
                Public Const CauseIn As String = "tridiumx.ibsLcm.blocks.LcmCauseIn"
                Public Const TimeStampIn As String = "tridiumx.ibsLcm.blocks.LcmTimeStampIn"
                Public Const Trend As String = "tridiumx.ibsLcm.blocks.LcmTrend"
            End Class
            Public Class GcmSerial
                Public Const GcmCommService As String = "tridiumx.gcm.GcmCommService"
                Public Const GcmSerialNetwork As String = "tridiumx.gcm.containers.GcmSerialNetwork"
                Public Const GcmDevice As String = "tridiumx.gcm.devices.GcmDevice"
                Public Const GenericAI As String = "tridiumx.gcm.blocks.GcmGenericAI"
                Public Const GenericAO As String = "tridiumx.gcm.blocks.GcmGenericAO"
                Public Const GenericBI As String = "tridiumx.gcm.blocks.GcmGenericBI"
                Public Const GenericBO As String = "tridiumx.gcm.blocks.GcmGenericBO"
                Public Const AnalogCmd As String = "tridiumx.gcm.blocks.GcmAnalogCmd"
                Public Const BinaryCmd As String = "tridiumx.gcm.blocks.GcmBinaryCmd"
                Public Const AvParam As String = "tridiumx.gcm.blocks.GcmAvParam"
                Public Const DvParam As String = "tridiumx.gcm.blocks.GcmDvParam"
                Public Const DateParam As String = "tridiumx.gcm.blocks.GcmDateParam"
                Public Const EnumParam As String = "tridiumx.gcm.blocks.GcmEnumParam"
                Public Const IntParam As String = "tridiumx.gcm.blocks.GcmIntParam"
                Public Const StringParam As String = "tridiumx.gcm.blocks.GcmStringParam"
                Public Const TimeParam As String = "tridiumx.gcm.blocks.GcmTimeParam"
                Public Const CauseIn As String = "tridiumx.gcm.blocks.GcmCauseIn"
                Public Const TimeStampIn As String = "tridiumx.gcm.blocks.GcmTimeStampIn"
                Public Const Trend As String = "tridiumx.gcm.blocks.GcmTrend"
            End Class
            Public Class Bacnet
                Public Const BacnetService As String = "tridiumx.bacnet.services.BACnetService"
                Public Const BacnetDevice As String = "tridiumx.bacnet.objects.BACnetDevice"
            End Class
            Public Class Lon
                Public Const LonWorksService As String = "tridiumx.lonworks.services.LonWorksService"
                Public Const LonTrunk As String = "tridiumx.lonworks.containers.LonTrunkNode"
                Public Const LocalLonDevice As String = "tridiumx.lonworks.devices.LocalLonDevice"
                Public Const LonChannel As String = "tridiumx.lonworks.containers.LonChannel"
                Public Const LonRouter As String = "tridiumx.lonworks.devices.LonRouter"
            End Class
            Public Class Aldenor
                Public Class Gcm
                    ''' <summary>
                    ''' Maps a block type to its class name by appending it to the gcm package,
                    ''' except that "OSS" and "SLECT" map to differently named classes. The match is
                    ''' case-sensitive, so "oss" falls through to the default and becomes
                    ''' "tridiumx.aldenor.gcm.oss".
                    ''' </summary>
                    Public Shared Function GetClassName(ByVal strBlockType As String) As String
                        Select Case strBlockType
                            Case "OSS" : Return "tridiumx.aldenor.gcm.OSSX"
                            Case "SLECT" : Return "tridiumx.aldenor.gcm.SLECT2"
                            Case Else : Return "tridiumx.aldenor.gcm." & strBlockType
                        End Select
                    End Function
                End Class
                Public Class Conversion
                    Public Const BsToFs As String = "tridiumx.aldenor.conversion.BsToFs"
                    Public Const FsToBs As String = "tridiumx.aldenor.conversion.FsToBs"
                End Class
                Public Class Objects
                    Public Const Annotation As String = "tridiumx.aldenor.objects.Annotation"
                    Public Const SelectFs As String = "tridiumx.aldenor.objects.SelectFs"
                    Public Const StatusValue As String = "tridiumx.aldenor.objects.StatusValue"
                End Class
                Public Class Sw
                    Public Const SwAnalogSetpoint As String = "tridiumx.aldenor.sw.SwAnalogSetpoint"
                    Public Const SwBinarySetpoint As String = "tridiumx.aldenor.sw.SwBinarySetpoint"
                    Public Const SwGxText As String = "tridiumx.aldenor.sw.SwGxText"
                    Public Const SwCmdString As String = "tridiumx.aldenor.sw.SwCmdString"
                End Class
            End Class
        End Class
        ''' <summary>
        ''' Supplies named XML fragments from one list element, loaded lazily from an embedded
        ''' resource and kept in a shared field.
        ''' </summary>
        Public Class NiagaraXmlFragments
            ''' <summary>
            ''' Nothing until the first get or an explicit set; once loaded, the same element is
            ''' reused for the rest of the process.
            ''' </summary>
            Private Shared mvarNiagaraXmlFragmentList As XmlElement

            Public Shared Property NiagaraXmlFragmentList() As XmlElement
                Get
                    ' Loads on first use only; a failed load leaves the field Nothing, so the next
                    ' get tries again.
                    If mvarNiagaraXmlFragmentList Is Nothing Then
                        Dim strError As String = String.Empty
                        Dim strFileName As String = "Niagara Xml Fragments.xml"
                        ' The resource is looked up in the assembly returned by
                        ' GetCallingAssembly, so which assembly's resources are searched depends
                        ' on the method that invokes this getter.
                        Dim xmlDoc As XmlDocument = Global.Aldenor.Types.SwReflection.GetAssemblyResourceAsXmlDocument(System.Reflection.Assembly.GetCallingAssembly, strFileName, strError)
                        ' Any reported error is turned into an exception, so callers of the getter
                        ' never receive a half-loaded list.
                        If strError <> String.Empty Then Throw New Exception("Unable to load Xml Fragment list from resource " & strFileName)
                        mvarNiagaraXmlFragmentList = xmlDoc.DocumentElement
                    End If
                    Return mvarNiagaraXmlFragmentList
                End Get
                Set(ByVal Value As XmlElement)
                    ' Lets callers supply their own list; assigning Nothing clears the cache and
                    ' forces a reload from the resource on the next get.
                    mvarNiagaraXmlFragmentList = Value
                End Set
            End Property

            'Find a fragment in the Niagara object list by looking at the name attribute for matching fragment name
            Public Shared Function FindNiagaraXmlFragment(ByVal strFragmentName As String) As XmlElement
                ' The list getter throws when the resource cannot be loaded, so this check only
                ' returns Nothing for a list that was set to Nothing from outside.
                Dim eleFragments As XmlElement = NiagaraXmlFragmentList
                If eleFragments Is Nothing Then Return Nothing
                ' Each fragment is wrapped in a child element carrying a name attribute; the first
                ' wrapper whose name matches is used.
                Dim eleFragment As XmlElement = Xml.SwXml.FindChildElementByAttributeValue(eleFragments, "name", strFragmentName)
                If eleFragment Is Nothing Then Return Nothing
                ' Returns the wrapper's first child node rather than the wrapper itself, so the
                ' fragment content must be the wrapper's first child.
                Return eleFragment.FirstChild
            End Function
        End Class
        ''' <summary>
        ''' Cleans exported XML files so that empty elements written over two lines become one-line
        ''' pairs and some characters are removed or replaced; every method reports failure as error
        ''' text and success as an empty string.
        ''' </summary>
        Public Class File
            ''' <summary>
            ''' Builds the set of tag names whose empty two-line form is collapsed; listed tags map
            ''' to True, and "properties" is added with False only when boolOnlyElementsToFix is
            ''' False. Dictionary.Add throws on a repeated key, so each name in the arrays must
            ''' appear once.
            ''' </summary>
            Private Shared Function CleanXmlFileEmptyElements(ByVal boolOnlyElementsToFix As Boolean) As Dictionary(Of String, Boolean)
                Dim dictStripEle As New Dictionary(Of String, Boolean)
                For Each strElement As String In New String() {"phoneNumber", "hostUserName", "workplaceHome", "browserHome", "stackTrace", _
                                                               "defaultValue", "DateDefault", "OATDefault", "TimeDefault", _
                                                               "emergencySet", "emergencyActive", "emergencyInactive", "emergencyAuto", _
                                                               "manualSet", "manualActive", "manualInactive", "manualAuto", _
                                                               "setDefaultValue", "setOverrideValue", "clearOverride", "setOverrideTimer", "setOverrideForever", "setDefaultActive", "setDefaultInactive", "setOverrideActive", "setOverrideInactive", _
                                                               "logRecords", "active", "inactive", "addressList", "select", "selfDoc"}
                    ' The Boolean value marks the tag as one to fix; CleanXmlFile1 reads only the
                    ' keys, so the value does not affect it.
                    dictStripEle.Add(strElement, True)
                Next
                If Not boolOnlyElementsToFix Then
                    For Each strElement As String In New String() {"properties"}
                        dictStripEle.Add(strElement, False)
                    Next
                End If
                Return dictStripEle
            End Function

            ''' <summary>
            ''' Dispatches on file size: below 1000000 as reported by SwFile.FileSize, the whole
            ''' file is cleaned in memory; at or above it, the file is streamed line by line so
            ''' large exports are never held in memory at once.
            ''' </summary>
            Public Shared Function CleanXmlFile(ByVal strXmlFileName As String, Optional ByVal strSaveAsXmlFileName As String = "") As String
                Dim strError As String = String.Empty
                ' Example: a file reported at 999999 goes to CleanXmlFile1; one reported at
                ' 1000000 goes to CleanXmlFile3.
                If SwFile.FileSize(strXmlFileName) < 1000000 Then
                    strError = CleanXmlFile1(strXmlFileName, strSaveAsXmlFileName)
                    If strError <> String.Empty Then Return strError
                Else
                    strError = CleanXmlFile3(strXmlFileName, strSaveAsXmlFileName)
                    If strError <> String.Empty Then Return strError
                End If
                Return strError
            End Function

            ''' <summary>
            ''' Reads the whole file into one string, applies regex collapses for each listed tag
            ''' and for portInfo, replaces characters, then writes the result in one call.
            ''' </summary>
            Private Shared Function CleanXmlFile1(ByVal strXmlFileName As String, Optional ByVal strSaveAsXmlFileName As String = "") As String
                Dim strError As String = String.Empty
                Dim strNewLine As String = String.Empty
                Dim strPattern As String = String.Empty
                ' With no save-as name the cleaned text overwrites the source file.
                If strSaveAsXmlFileName = String.Empty Then strSaveAsXmlFileName = strXmlFileName
                strNewLine = SwFile.FileReadAll(strXmlFileName, strError)
                If strError <> String.Empty Then Return strError
                ' Only tags in this list, written without attributes, are collapsed on this path;
                ' other empty elements keep their line break.
                Dim dictStripEle As Dictionary(Of String, Boolean) = CleanXmlFileEmptyElements(True)
                For Each strEle As String In dictStripEle.Keys
                    strNewLine = CleanNewlineInEntry(strNewLine, strEle)
                Next
                ' portInfo carries an attribute, so the per-tag pattern (which only matches bare
                ' tags) cannot reach it and it gets its own pattern for the radix="16" form.
                strPattern = "\<portInfo radix=""16""\>\s+\<\/portInfo\>"
                strNewLine = Regex.Replace(strNewLine, strPattern, "<portInfo radix=""16""></portInfo>")
                ' Character replacement runs after the regex passes, over the whole text at once.
                strNewLine = CleanLineForBadSymbols(strNewLine)
                ' The write happens only after all edits succeed, so a read failure leaves the
                ' target file untouched.
                strError = SwFile.FileWriteAll(strSaveAsXmlFileName, strNewLine)
                If strError <> String.Empty Then Return strError
                Return strError
            End Function

            ''' <summary>
            ''' Collapses every bare opening tag followed by one or more whitespace characters
            ''' (including newlines) and its closing tag, e.g. "&lt;active&gt;" newline spaces
            ''' "&lt;/active&gt;" becomes "&lt;active&gt;&lt;/active&gt;".
            ''' </summary>
            Private Shared Function CleanNewlineInEntry(ByVal strContents As String, ByVal strTag As String) As String
                ' \s+ needs at least one whitespace character, so pairs that are already adjacent
                ' are left as they are; the tag name goes into the pattern without escaping.
                Dim strPattern As String = "\<" & strTag & "\>\s+\<\/" & strTag & "\>"
                strContents = Regex.Replace(strContents, strPattern, "<" & strTag & "></" & strTag & ">")
                Return strContents
            End Function

            ''' <summary>
            ''' Applied to both cleanup paths: removes one character and its literal entity form,
            ''' and turns two other characters into the entity text "&amp;#x00B0;".
            ''' </summary>
            Private Shared Function CleanLineForBadSymbols(ByVal strLine As String) As String
                ' Removal runs before the replacements below; the steps act on separate
                ' characters, so their order does not change the result.
                strLine = strLine.Replace(Chr(&HC2), String.Empty)
                strLine = strLine.Replace("&#x00C2;", String.Empty)
                strLine = strLine.Replace(Chr(&HB0), "&#x00B0;")
                strLine = strLine.Replace(Chr(&HBA), "&#x00B0;")
                Return strLine
            End Function

            ''' <summary>
            ''' Streams the file through a window of two lines, so it can merge a one-line opening
            ''' tag with a closing tag on the next line, keeping the tag's attributes, which the
            ''' regex path does not do.
            ''' </summary>
            Private Shared Function CleanXmlFile3(ByVal strXmlFileName As String, Optional ByVal strSaveAsXmlFileName As String = "") As String
                Dim strError As String = String.Empty
                If strSaveAsXmlFileName = String.Empty Then strSaveAsXmlFileName = strXmlFileName
                Dim boolIsRenamed As Boolean = False
                Dim strWriteToFileName As String = strSaveAsXmlFileName
                ' When input and output are the same file (compared case-insensitively), output
                ' goes to a ".temp" sibling that replaces the source only after both streams are
                ' closed, because the source cannot be overwritten while it is being read.
                If strSaveAsXmlFileName.ToLower = strXmlFileName.ToLower Then
                    boolIsRenamed = True
                    strWriteToFileName = strSaveAsXmlFileName & ".temp"
                End If
                Dim srInput As System.IO.StreamReader = Nothing
                Dim srOutput As System.IO.StreamWriter = Nothing
                Try
                    srInput = New System.IO.StreamReader(strXmlFileName)
                    srOutput = New System.IO.StreamWriter(strWriteToFileName)
                    ' strLine1 is the line being decided on and strLine2 is the look-ahead; each
                    ' step writes strLine1 or a merged pair and then moves the window forward.
                    Dim strLine1 As String = srInput.ReadLine
                    Dim strLine2 As String = srInput.ReadLine
                    While Not srInput.EndOfStream
                        Dim strLine1Trimmed As String = strLine1.Trim
                        Dim strLine2Trimmed As String = strLine2.Trim
                        ' InStr is 1-based, so this holds when the first ">" is the final
                        ' character: "<portInfo radix=""16"">" qualifies, but "<a>text</a>" does
                        ' not, because its first ">" is at position 3.
                        If strLine1Trimmed.StartsWith("<") AndAlso InStr(strLine1Trimmed, ">") = strLine1Trimmed.Length Then
                            'Check for combining elements that are separated by newline char in the xml file for performance reasons when the file is 100's of megabytes
                            Dim strTagInner As String = String.Empty
                            ' strTagInner receives the text between the angle brackets, attributes
                            ' included, e.g. "portInfo radix=""16""".
                            StrInsideDelimiters(strLine1Trimmed, "<", ">", False, strTagInner)
                            ' The tag name is taken from the inner text up to a space, so the
                            ' closing tag compared next carries no attributes.
                            Dim strTagOnly As String = StrLeftBeforeString(strTagInner, " ", strTagInner)
                            ' The close must be the whole trimmed next line, e.g. "</portInfo>"; a
                            ' close with other text on the line is not merged.
                            If strLine2Trimmed = "</" & strTagOnly & ">" Then
                                'Changed newline in entry
                                Dim strLeadingChars As String = StrLeftBeforeString(strLine1, "<", "")
                                strTagInner = CleanLineForBadSymbols(strTagInner)
                                ' Only the inner tag text gets character replacement here, because
                                ' the rest of the merged line is built from the tag name and the
                                ' leading whitespace.
                                srOutput.WriteLine(strLeadingChars & "<" & strTagInner & "></" & strTagOnly & ">")
                                ' Both lines of the window were used up by the merge, so two new
                                ' lines are read; if the stream ends after one, that last line is
                                ' written before leaving.
                                If Not srInput.EndOfStream Then strLine1 = srInput.ReadLine Else Exit While
                                If Not srInput.EndOfStream Then strLine2 = srInput.ReadLine Else srOutput.WriteLine(strLine1) : Exit While
                            Else
                                'This tag is closed on same line ... blahblah</bleh>
                                strLine1 = CleanLineForBadSymbols(strLine1)
                                srOutput.WriteLine(strLine1)
                                ' The look-ahead becomes the current line and one new line is
                                ' read, so the window moves by one line.
                                strLine1 = strLine2
                                If Not srInput.EndOfStream Then strLine2 = srInput.ReadLine Else srOutput.WriteLine(strLine1) : Exit While
                            End If
                        Else
                            ' Any line that is not a lone opening tag is written unchanged apart
                            ' from character replacement.
                            strLine1 = CleanLineForBadSymbols(strLine1)
                            srOutput.WriteLine(strLine1)
                            strLine1 = strLine2
                            If Not srInput.EndOfStream Then strLine2 = srInput.ReadLine Else srOutput.WriteLine(strLine1) : Exit While
                        End If
                        ' Once the reader is at the end, both pending lines are written here,
                        ' because the loop condition would otherwise drop them.
                        If srInput.EndOfStream Then
                            srOutput.WriteLine(strLine1)
                            srOutput.WriteLine(strLine2)
                            Exit While
                        End If
                    End While
                    ' Closing both streams before the rename releases the handles the rename
                    ' needs.
                    srOutput.Flush()
                    srOutput.Close()
                    srOutput.Dispose()
                    srInput.Close()
                    srInput.Dispose()
                    If boolIsRenamed Then
                        SwFile.FileRename(strWriteToFileName, strSaveAsXmlFileName, True)
                    End If
                Catch ex As Exception
                    ' The error text from the exception is returned instead of rethrown, as the
                    ' other cleanup methods do.
                    strError = ex.Message
                    If srInput IsNot Nothing Then srInput.Dispose()
                    ' Disposing the writer can throw again while it flushes buffered output, so
                    ' that failure is swallowed to keep the first error message.
                    Try
                        If srOutput IsNot Nothing Then srOutput.Dispose()
                    Catch
                    End Try
                End Try
                Return strError
            End Function
        End Class
        ''' <summary>
        ''' Finds elements in a loaded station document, starting from the first child element of
        ''' the document root.
        ''' </summary>
        Public Class Document
            ''' <summary>
            ''' Turns a swid such as "/Station1/Net/Dev" into the name list ["Station1","Net","Dev"]
            ''' and matches it against name attributes from the station element downward; the first
            ''' segment must match the station element itself.
            ''' </summary>
            Public Shared Function FindNodeBySwid(ByVal xmlNiagaraDoc As XmlDocument, ByVal strFullSwid As String) As XmlElement
                Dim xmlStationNode As XmlElement
                Try
                    ' A missing document or root throws when dereferenced, and the catch turns
                    ' that into Nothing.
                    xmlStationNode = Xml.SwXml.GetFirstChildElement(xmlNiagaraDoc.DocumentElement) 'This is the platform or station node
                    If xmlStationNode Is Nothing Then Return Nothing
                Catch ex As Exception
                    Return Nothing
                End Try
                ' Both slash styles are accepted by converting to backslashes before splitting,
                ' and one leading separator is dropped so the first segment is the station name.
                strFullSwid = strFullSwid.Replace("/", "\")
                If strFullSwid.StartsWith("\") Then strFullSwid = strFullSwid.Substring(1)
                Dim strNodeNames() As String = strFullSwid.Split("\"c)
                FindNodeBySwid = FindNodeBySwid(xmlStationNode, strNodeNames, 0)
            End Function

            ''' <summary>
            ''' Recursive depth-first match: the element's name attribute (missing counts as "")
            ''' must equal the name at intIndex, compared case-insensitively, before its child
            ''' elements are searched for the next name.
            ''' </summary>
            Private Shared Function FindNodeBySwid(ByVal xmlNode As XmlNode, ByVal strNodeNames() As String, ByVal intIndex As Integer) As XmlElement
                If xmlNode.NodeType <> XmlNodeType.Element Then Return Nothing
                Dim strNodeName As String = Xml.SwXml.GetAttributeValue(xmlNode, "name", "").ToLower
                If strNodeName = strNodeNames(intIndex).ToLower Then
                    ' At the last name the match is complete; the first matching path in document
                    ' order wins, and siblings with the same name are only tried if an earlier
                    ' branch fails further down.
                    If intIndex = strNodeNames.Length - 1 Then
                        'We are done, this is the element we are looking for
                        Return xmlNode
                    Else
                        'Look for matches amoung all of the child elements
                        Dim xmlChildNode As XmlNode
                        ' Non-element children such as text and comments are skipped here, and the
                        ' recursive call rejects them again.
                        For Each xmlChildNode In xmlNode.ChildNodes
                            If xmlChildNode.NodeType = XmlNodeType.Element Then
                                Dim xmlElement As XmlElement = FindNodeBySwid(xmlChildNode, strNodeNames, intIndex + 1)
                                If Not xmlElement Is Nothing Then Return xmlElement
                            End If
                        Next
                    End If
                End If
                'This element is unwanted
                Return Nothing
            End Function
            ''' <summary>
            ''' Returns the same starting element FindNodeBySwid uses, or Nothing when the document,
            ''' its root or a child element is missing.
            ''' </summary>
            Public Shared Function GetStationNode(ByVal xmlNiagaraDoc As XmlDocument) As XmlElement
                Dim xmlStationNode As XmlElement
                Try
                    xmlStationNode = Xml.SwXml.GetFirstChildElement(xmlNiagaraDoc.DocumentElement) 'This is the platform or station node
                    If xmlStationNode Is Nothing Then Return Nothing
                Catch ex As Exception
                    Return Nothing
                End Try
                Return xmlStationNode
            End Function
        End Class
        Public Partial Class Swid
            ''' <summary>
            ''' Splits at the last ".", e.g. "/S/Net/Dev.out" gives node "/S/Net/Dev" and property
            ''' "out"; a dot inside a node name therefore also counts as the separator when no
            ''' property follows it.
            ''' </summary>
            Public Shared Function ParseSwidEx(ByVal strSwidEx As String, ByRef strNode As String, ByRef strProperty As String) As Boolean
                'Will return node and property from a full swid and property name
                Dim intPos As Integer = InStrRev(strSwidEx, ".")
                ' With no dot the ByRef outputs are left unchanged and False is returned, so
                ' callers must check the result before using them.
                If intPos = 0 Then Return False
                ' InStrRev is 1-based, so intPos - 1 characters are the text before the dot and
                ' Mid from intPos + 1 is the text after it.
                strNode = StrLeft(strSwidEx, intPos - 1)
                strProperty = Mid(strSwidEx, intPos + 1)
                Return True
            End Function

            ''' <summary>
            ''' Drops the last path segment, e.g. "/S/Net/Dev" gives "/S/Net"; "/S" gives an empty
            ''' string, as does a swid with no slash.
            ''' </summary>
            Public Shared Function GetParentSwid(ByVal strSwid As String) As String
                Dim intPos As Integer = InStrRev(strSwid, "/")
                If intPos > 0 Then Return Left(strSwid, intPos - 1)
                Return String.Empty
            End Function

            ''' <summary>
            ''' Gives the first path segment with or without a leading slash, e.g. "/S/Net" and
            ''' "S/Net" both give "S", and "S" alone gives "S".
            ''' </summary>
            Public Shared Function GetStationName(ByVal strSwid As String) As String
                If strSwid.StartsWith("/") Then strSwid = Mid(strSwid, 2)
                Return StrLeftBeforeString(strSwid, "/", strSwid)
            End Function

            ''' <summary>
            ''' Rewrites a swid that is the renamed node or lies beneath it; boolUpdated reports
            ''' whether anything changed. Example: original "/S/A", new "/S/B", swid "/S/A/x" gives
            ''' "/S/B" &amp; "/x" = "/S/B/x".
            ''' </summary>
            Public Shared Function UpdateForRenamedNode(ByVal strSwid As String, ByVal strOriginalSwidOfRenamedNode As String, ByVal strNewSwidOfRenamedNode As String, Optional ByRef boolUpdated As Boolean = False) As String
                ' A swid shorter than the original path can neither equal it nor lie under it, so
                ' it is returned as is.
                If strOriginalSwidOfRenamedNode.Length > strSwid.Length Then
                    boolUpdated = False
                    Return strSwid
                End If
                If strSwid = strOriginalSwidOfRenamedNode Then
                    boolUpdated = True
                    Return strNewSwidOfRenamedNode
                ElseIf strSwid.StartsWith(strOriginalSwidOfRenamedNode & "/") Then
                    boolUpdated = True
                    ' Mid from the original length + 1 keeps the remainder starting at its slash,
                    ' so the new prefix and the rest join without a doubled or missing separator.
                    Return strNewSwidOfRenamedNode & Mid(strSwid, strOriginalSwidOfRenamedNode.Length + 1)
                End If
                boolUpdated = False
                Return strSwid
            End Function

            ''' <summary>
            ''' Rewrites only a swid that equals the moved node's path, comparing both with a
            ''' leading slash; descendants of the moved node are returned unchanged, with
            ''' boolUpdated False.
            ''' </summary>
            Public Shared Function UpdateForMovedNode(ByVal strSwid As String, ByVal strOriginalSwidOfMovedNode As String, ByVal strNewSwidOfMovedNode As String, Optional ByRef boolUpdated As Boolean = False) As String
                ' Whether the input had a leading slash is recorded so the result keeps the
                ' caller's form.
                Dim boolStartedWithSlash As Boolean = strSwid.StartsWith("/")
                strSwid = StrEnsurePrefix(strSwid, "/")
                strOriginalSwidOfMovedNode = StrEnsurePrefix(strOriginalSwidOfMovedNode, "/")
                If strSwid = strOriginalSwidOfMovedNode Then
                    boolUpdated = True
                    ' Example: swid "S/A", original "/S/A", new "/T/A" gives "T/A"; the same input
                    ' given as "/S/A" gives "/T/A".
                    If boolStartedWithSlash Then Return StrEnsurePrefix(strNewSwidOfMovedNode, "/") Else Return Global.Aldenor.Types.SwString.StrEnsureNoPrefix(strNewSwidOfMovedNode, "/")
                Else
                    boolUpdated = False
                    ' With no match the prefix added above is removed again when the input had
                    ' none, so the swid comes back in its original form.
                    Return If(boolStartedWithSlash, strSwid, Mid(strSwid, 2))
                End If
            End Function

        End Class
    End Class

End Namespace
