' Collects the settings and shared lookup data that one compile run works from, and queues links
' whose targets can only be resolved after other objects are generated. A DeferredLink records a
' source XML element and property plus a destination, which is an LPID, a block attribute or a
' setpoint. DeferredLinkList.GenerateLinks later calls GenerateLink on each entry, passing the
' parameters object; the link resolves its destination to a swid and adds a smart or UI link, and
' any failure becomes an error message. VeltaLiaCompilerParameters holds the lists and flags,
' loads the units table in its constructor and loads the GCM block attribute table on first read.
' PmCompilerAsdBlockAttributeTableEntry wraps one row of that attribute table and converts
' attribute value text into XML value text according to the row's data type.
Imports Aldenor.Data
Imports Aldenor.Qt.Types
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Qt.PmToBeMoved.Supersedes
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Signal
Imports Aldenor.Qt.Node.Screens
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Setpoints
Imports Aldenor.Qt.Node.Schedules
Imports Aldenor.Qt.Node.Calendars

Namespace Compiler
    ''' <summary>
    ''' Groups the deferred link record and its list; the outer class itself holds no state.
    ''' </summary>
    Public Class VeltaLiaCompilerLinks
        Public Class DeferredLink
            ''' <summary>
            ''' LinkType chooses the branch GenerateLink takes and which destination field it reads.
            ''' GcmAttribute reads DestAttribute. GcmAttributeToSetpointOvtim reads DestSetpoint.
            ''' GcmRnetToGcmAttribute reads DestAttribute for an exception check and then DestLpid.
            ''' All other values resolve DestLpid.
            ''' </summary>
            Enum DeferredLinkType
                Unspecified = 0
                UI = 1
                Trigger = 2
                GcmAttribute = 3
                GcmAttributeToSetpointOvtim = 4
                GcmRnetToGcmAttribute = 5
            End Enum
            Public SourceNodeXml As System.Xml.XmlElement
            Public SourceProperty As String = String.Empty
            ''' <summary>
            ''' No constructor sets this field. For GcmRnetToGcmAttribute links, GenerateLink writes
            ''' a report code and a note to it when the attribute is a known exception, so it must
            ''' be assigned before then.
            ''' </summary>
            Public SourceBlock As VeltaLiaAsdBlockNode = Nothing
            Public LinkType As DeferredLinkType
            Public DestLpid As String = String.Empty
            Public DestAttribute As VeltaLiaAsdBlockAttributeNode = Nothing
            Public DestSetpoint As Node.Setpoints.VeltaLiaSetpointNode = Nothing
            ''' <summary>
            ''' Any non-empty error text that GenerateLink returns gets this prefix and ": " in
            ''' front of it. Every constructor replaces this default with its argument.
            ''' </summary>
            Public ErrorMessagePrefix As String = "Unable to generate deferred link"

            ''' <summary>
            ''' The LPID constructor. Its link type defaults to Unspecified, which GenerateLink
            ''' turns into a smart link to the resolved point's swid. For GcmRnetToGcmAttribute,
            ''' DestAttribute and SourceBlock are read later, so they must be set after
            ''' construction.
            ''' </summary>
            Public Sub New(ByVal xmlSource As System.Xml.XmlElement, ByVal strSourceProperty As String, ByVal strDestLpid As String, ByVal strErrorMessagePrefix As String, Optional ByVal intLinkType As DeferredLinkType = DeferredLinkType.Unspecified)
                SourceNodeXml = xmlSource
                SourceProperty = strSourceProperty
                DestLpid = strDestLpid
                ErrorMessagePrefix = strErrorMessagePrefix
                LinkType = intLinkType
            End Sub

            ''' <summary>
            ''' The attribute constructor always sets LinkType to GcmAttribute. DestLpid stays empty
            ''' because that branch never reads it.
            ''' </summary>
            Public Sub New(ByVal xmlSource As System.Xml.XmlElement, ByVal strSourceProperty As String, ByVal attrDest As VeltaLiaAsdBlockAttributeNode, ByVal strErrorMessagePrefix As String)
                SourceNodeXml = xmlSource
                SourceProperty = strSourceProperty
                DestAttribute = attrDest
                ErrorMessagePrefix = strErrorMessagePrefix
                LinkType = DeferredLinkType.GcmAttribute
            End Sub

            ''' <summary>
            ''' The setpoint constructor sets GcmAttributeToSetpointOvtim, so the link points at the
            ''' override-minutes-remaining slot of the setpoint's generated node.
            ''' </summary>
            Public Sub New(ByVal xmlSource As System.Xml.XmlElement, ByVal strSourceProperty As String, ByVal setpoint As VeltaLiaSetpointNode, ByVal strErrorMessagePrefix As String)
                SourceNodeXml = xmlSource
                SourceProperty = strSourceProperty
                DestSetpoint = setpoint
                ErrorMessagePrefix = strErrorMessagePrefix
                LinkType = DeferredLinkType.GcmAttributeToSetpointOvtim
            End Sub

            ''' <summary>
            ''' Returns an empty string on success and the prefixed error text otherwise. The
            ''' destination field for the link type must not be Nothing. Example: with the prefix
            ''' "Unable to link fan" and an attribute that has no swid, the result is "Unable to
            ''' link fan: Unable to link to attribute '…'; destination swid not found".
            ''' </summary>
            Public Function GenerateLink(ByVal pmcParams As VeltaLiaCompilerParameters) As String
                Dim strError As String = String.Empty

                Select Case LinkType
                    Case DeferredLinkType.GcmAttribute
                        ' An empty swid means the attribute has no generated element to point at,
                        ' so the failure is reported and no link with a blank target is added.
                        Dim strDestSwid As String = DestAttribute.PmGenLinkSwidEx
                        If strDestSwid = String.Empty Then
                            strError = "Unable to link to attribute '" + DestAttribute.AttributeFullName(False) + "'; destination swid not found"
                        Else
                            ' Build the normal smart link
                            VeltaLiaNiagaraXmlFile.Links.AddSmartLink(SourceNodeXml, SourceProperty, strDestSwid)
                        End If

                    Case DeferredLinkType.GcmAttributeToSetpointOvtim
                        ' Only a generated setpoint node has a swid that the slot name can be
                        ' appended to; without one, the failure is reported.
                        If DestSetpoint.PmGenXmlSwSetpointEs Is Nothing Then
                            strError = "Unable to link to setpoint '" + DestSetpoint.SetpointName + "'; setpoint was not generated in Graphics station"
                        Else
                            ' Example: if the setpoint node's swid is "S1", the link target
                            ' becomes "S1.OverrideMinutesRemaining".
                            Dim strEsSetpointOvtimLink As String = VeltaLiaNiagaraXmlFile.Node.GetSwid(DestSetpoint.PmGenXmlSwSetpointEs) + ".OverrideMinutesRemaining"
                            VeltaLiaNiagaraXmlFile.Links.AddSmartLink(SourceNodeXml, SourceProperty, strEsSetpointOvtimLink)
                        End If

                    Case Else
                        ' Unspecified, UI, Trigger and GcmRnetToGcmAttribute all reach this
                        ' branch. The flag lets the RNET check skip LPID resolution without
                        ' setting an error string.
                        Dim boolResolveLpid As Boolean = True

                        If LinkType = DeferredLinkType.GcmRnetToGcmAttribute Then
                            Dim strEntryError As String = String.Empty
                            ' Reading this property may load the workbook on first use. If the
                            ' load fails it returns Nothing, so attrTable is tested before
                            ' GetEntry is called. strEntryError is never reported.
                            Dim attrTable As PmCompilerAsdBlockAttributeTable = pmcParams.GcmBlockAttributeTable
                            Dim entry As PmCompilerAsdBlockAttributeTableEntry = Nothing
                            If attrTable IsNot Nothing Then entry = attrTable.GetEntry(DestAttribute, strEntryError)

                            ' A known exception is recorded in the source block's report code and
                            ' note instead of the returned error. As a result, GenerateLinks adds
                            ' no message for it and no link is made.
                            If entry IsNot Nothing AndAlso entry.PmGenIsKnownAttributeException Then
                                SourceBlock.PmGenBlockReportCode = VeltaLiaCompilerReportCodes.AsdBlockReportCode.ErrorDataNotFound
                                SourceBlock.PmGenBlockReportNote = "Cannot link RNET to " + DestAttribute.AttributeFullName(True) + ": " + entry.PmGenAttributeExceptionMessage
                                boolResolveLpid = False
                            End If
                        End If

                        If boolResolveLpid Then
                            Dim linkpoint As VeltaLiaCompilerLinkablePoints.LinkablePoint = VeltaLiaCompilerLinkablePoints.ResolveLpid(pmcParams, DestLpid)

                            ' A negative LinkType on the resolved point marks a failed resolution,
                            ' and its reason is in ErrorMessage.
                            If linkpoint.LinkType <= -1 Then
                                strError = linkpoint.ErrorMessage
                            Else
                                ' This inner select switches on the deferred link's own type, not
                                ' on the resolved point's LinkType that was tested above.
                                Select Case LinkType
                                    Case DeferredLinkType.Unspecified, DeferredLinkType.GcmRnetToGcmAttribute
                                        ' The getter receives strError ByRef. If the swid comes
                                        ' back empty, Exit Select ends the case without adding a
                                        ' link, and any text the getter left in strError is
                                        ' prefixed below.
                                        Dim strSourceSwid As String = linkpoint.GetUncLinkableSwidEx(strError)
                                        If strSourceSwid = String.Empty Then Exit Select

                                        VeltaLiaNiagaraXmlFile.Links.AddSmartLink(SourceNodeXml, SourceProperty, strSourceSwid)

                                    Case DeferredLinkType.UI
                                        Dim strUILinkSwid As String = linkpoint.GetUiLinkableSwidEx(strError)
                                        If strUILinkSwid = String.Empty Then Exit Select

                                        ' The argument order differs from AddSmartLink: the
                                        ' resolved swid comes first, the element is bound through
                                        ' its "binding" property, and SourceProperty is not used.
                                        VeltaLiaNiagaraXmlFile.Links.AddUiLink(strUILinkSwid, SourceNodeXml, "binding")

                                    Case Else
                                        System.Diagnostics.Debugger.Break()
                                End Select
                            End If
                        End If
                End Select

                ' Only non-empty errors get the prefix, so a success stays an empty string, which
                ' is what GenerateLinks tests for.
                If strError <> String.Empty Then
                    strError = Me.ErrorMessagePrefix + ": " + strError
                End If

                Return strError
            End Function
        End Class

        ''' <summary>
        ''' Holds links collected during generation so they can be resolved together in one pass by
        ''' GenerateLinks.
        ''' </summary>
        Public Class DeferredLinkList
            Inherits List(Of DeferredLink)

            ''' <summary>
            ''' Processes links in list order and continues after a failure, so one bad link does
            ''' not stop the rest. Each non-empty result becomes one Error message with zeros for
            ''' the two numeric arguments. An empty list returns an empty collection.
            ''' </summary>
            Public Function GenerateLinks(ByVal pmcParams As VeltaLiaCompilerParameters) As Aldenor.Types.SwMessageCollection
                Dim strError As String = String.Empty
                Dim msgs As New Aldenor.Types.SwMessageCollection
                For Each link As DeferredLink In Me
                    strError = link.GenerateLink(pmcParams)
                    If strError <> String.Empty Then
                        msgs.AddMessage(strError, Aldenor.Types.SwMessageType.Error, 0, 0)
                    End If
                Next
                Return msgs
            End Function
        End Class
    End Class


    ''' <summary>
    ''' Carries one compile's settings, device and point lists, style objects and error collection.
    ''' It is passed to each DeferredLink so the link can resolve LPIDs and read the attribute
    ''' table.
    ''' </summary>
    Public Class VeltaLiaCompilerParameters
        Private mvarQtGlobals As VeltaLiaGlobals
        Public AptDptHoldOverride As Boolean = True
        Public ScreenGenerator As VeltaLiaScreenGeneratorParameters

        Public NiagaraDevices As New VeltaLiaNiagaraDeviceList
        ''' <summary>
        ''' Holds links added during generation. Calling GenerateLinks on this list returns a
        ''' message collection; it does not write to ErrorMessages.
        ''' </summary>
        Public DeferredLinks As New VeltaLiaCompilerLinks.DeferredLinkList
        ''' <summary>
        ''' Within this class, only the constructor writes here, and only when the units table fails
        ''' to load.
        ''' </summary>
        Public ErrorMessages As New Aldenor.Types.SwMessageCollection
        Public CompilerVersion As String = "2.3.1"
        Public AldenorStudioVersion As String = String.Empty

        Public Signal As VeltaLiaSignalSystemNode
        Public Gcms As New VeltaLiaGcmDeviceList
        Public Uncs As New VeltaLiaNiagaraDeviceList
        Public Es As VeltaLiaNiagaraDeviceNode

        Public ProjectType As VeltaLiaPmcProjectType = VeltaLiaPmcProjectType.Full
        Public CustomSignalPointTables As New List(Of SwLookupTable)
        Public Setpoints As New VeltaLiaSetpointList
        Public Schedules As New VeltaLiaScheduleList
        Public Calendars As New VeltaLiaCalendarList
        Public GlobalValues As New PmGlobalValueList
        Public SupersedeTables As New SupersedesTableList
        Public Screens As New VeltaLiaScreenList
        Public LogicBlocks As New PmLogicBlockList(PmLogicBlockListContext.Global)
        Public GcmReceiveBlocks As New VeltaLiaAsdBlockList(VeltaLiaAsdBlockFormat.Gcm)
        Public SignalLcmPoints As New VeltaLiaCompilerAsdGcmToUnc.SignalLcmPointInfoList
        Public DigitalBitmapImageList As New VeltaLiaSignalDigitalBitmapImageList
        Public SeparateSchedulesInEsByGcm As Boolean = True
        Public SetpointStyle As New Setpoints.SetpointStyle
        Public PmcStyle As New VeltaLiaCompilerStyle
        ''' <summary>
        ''' Stays Nothing until the GcmBlockAttributeTable property loads the table successfully.
        ''' </summary>
        Private mvarGcmBlockAttributeTable As PmCompilerAsdBlockAttributeTable
        ''' <summary>
        ''' Set once in the constructor, either to the shared table or to a table loaded by this
        ''' instance.
        ''' </summary>
        Private mvarUnitsTable As VeltaLiaEngineeringUnitsTable
        Public GeneratedLinkablePoints As New VeltaLiaCompilerLinkablePoints.LinkablePointList
        Public CreateLogsForSignalScreens As Boolean = True
        Public LogArchiveParams As VeltaLiaNiagaraXmlFile.Logs.LogParams
        Public TrendLogArchiveParams As VeltaLiaNiagaraXmlFile.Logs.LogParams
        Public AlarmParams As New VeltaLiaCompilerAlarmParams
        'Variables only added for support (no prompts in AldenorStudio)

        Public CreateTrendBlockLogs As Boolean
        Public CreateDailyBlockSchedules As Boolean
        Public GenerateGcmAsSerial As Boolean

        '---------------------------------------------------

        Public PmcContainer As VeltaLiaPmcContainerNode
        Public ProgressBar As System.Windows.Forms.ProgressBar

        ''' <summary>
        ''' A Nothing argument falls back to VeltaLiaGlobals.Current. The units table is shared when
        ''' GlobalTable is already set; otherwise it is read from the workbook beside the
        ''' application, for example "&lt;app&gt;\Resources\Databases\Units Table.xls".
        ''' </summary>
        Public Sub New(Optional ByVal qtGlobals As VeltaLiaGlobals = Nothing)
            If qtGlobals Is Nothing Then qtGlobals = VeltaLiaGlobals.Current
            Me.mvarQtGlobals = qtGlobals

            ' Initialize shared values
            If VeltaLiaEngineeringUnitsTable.GlobalTable Is Nothing Then
                Dim strError As String = String.Empty
                Dim strDatabasePath As String = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash + "Resources\Databases\Units Table.xls"
                ' This constructor does not assign GlobalTable, so every instance created while
                ' GlobalTable is Nothing reads the workbook again. Even when strError comes back
                ' set, mvarUnitsTable keeps the constructed object; the failure shows up only in
                ' ErrorMessages.
                Me.mvarUnitsTable = New VeltaLiaEngineeringUnitsTable(strDatabasePath, "Units Table", strError)
                If strError <> String.Empty Then
                    Me.ErrorMessages.AddMessage("Unable to load Units Table from '" + strDatabasePath + "': " + strError, Aldenor.Types.SwMessageType.Error, 0, 0)
                End If
            Else
                Me.mvarUnitsTable = VeltaLiaEngineeringUnitsTable.GlobalTable
            End If
        End Sub

        ''' <summary>
        ''' The lookup goes through Screens, so a screen must be in that list before it can be found
        ''' by name.
        ''' </summary>
        Public Function FindScreenByName(strScreenName As String) As VeltaLiaScreenNode
            Return Me.Screens.FindByScreenName(strScreenName)
        End Function

        Public ReadOnly Property UnitsTable As VeltaLiaEngineeringUnitsTable
            Get
                Return Me.mvarUnitsTable
            End Get
        End Property

        ''' <summary>
        ''' Loads the table lazily. On failure it shows a message box and returns Nothing; because
        ''' the field stays Nothing, the next read tries again and shows the box again. Callers must
        ''' handle Nothing, as GenerateLink does.
        ''' </summary>
        Public ReadOnly Property GcmBlockAttributeTable As PmCompilerAsdBlockAttributeTable
            Get
                If Me.mvarGcmBlockAttributeTable Is Nothing Then
                    Dim strError As String = String.Empty
                    Dim strPmBlockFile As String = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash + "Resources\Databases\Asd Block Database.xls"
                    Dim dt As DataTable = LoadGcmBlockAttributeTable(strPmBlockFile, "Gcm Block Attributes", strError)

                    If dt Is Nothing Then
                        System.Windows.Forms.MessageBox.Show("Unable to load GCM Block Attribute Table from '" + strPmBlockFile + "': " + strError)
                    Else
                        ' Wraps the DataTable in a lookup table before building the attribute
                        ' table, which is then cached for this instance.
                        Dim tbl As New Aldenor.Data.SwLookupTable(dt)

                        Me.mvarGcmBlockAttributeTable = New PmCompilerAsdBlockAttributeTable(tbl)
                    End If
                End If

                Return Me.mvarGcmBlockAttributeTable
            End Get
        End Property

        ''' <summary>
        ''' Keeps only rows whose IncludeAttribute column is not an empty string. Under SQL
        ''' comparison rules, a NULL cell also fails the &lt;&gt; test, so blank rows are dropped as
        ''' well. Returns Nothing, with strError filled by ExecuteDataTable, when the query fails.
        ''' </summary>
        Private Function LoadGcmBlockAttributeTable(ByVal strAsdBlockDatabaseFileName As String, ByVal strWorkbookOrTableName As String, ByRef strError As String) As DataTable
            Dim db As New Aldenor.Data.SwDbConnection(strAsdBlockDatabaseFileName)
            ' The sheet or table name passes through TableNameQualified instead of being inserted
            ' into the SQL as given.
            Dim strSql As String = "SELECT * FROM " + db.TableNameQualified(strWorkbookOrTableName) + " WHERE IncludeAttribute <> ''"
            Dim dtBlockTypes As DataTable = db.ExecuteDataTable(strSql, "GcmBlockAttributes", strError)
            If dtBlockTypes Is Nothing Then
                ' Failed to load table, error in str_error
            Else
                ' Table loaded in dt_block_types
            End If
            Return dtBlockTypes
        End Function

        Public Class VeltaLiaCompilerAlarmParams
            Public NotificationClass As Integer = 0
        End Class

    End Class


    ''' <summary>
    ''' Holds screen generation settings. The constructor sets four of the flags, and the rest are
    ''' changed by assigning the fields directly.
    ''' </summary>
    Public Class VeltaLiaScreenGeneratorParameters
        Public BackgroundColor As System.Drawing.Color = System.Drawing.Color.White
        Public GeneratedScreenWidth As Integer = 800
        Public GeneratedScreenHeight As Integer = 600

        Public TextPointsAsBlockNumbers As Boolean = False
        Public StaticTextInBackground As Boolean = True
        Public GraduatedFillScaleTextInBackground As Boolean = True
        Public GenerateIndexSheet As Boolean = False
        Public GenerateMicroPointImage As Boolean = False
        Public IsVectorImage As Boolean = False
        Public SignalColorScreen As Boolean = False
        Public SignalGreyScaleScreen As Boolean = False

        Public GxTextFontSize As Integer = 12
        Public GxTextFontName As String = "SansSerif"

        Public Station As VeltaLiaNiagaraStationManager

        Public GxPageParentSwid As String = String.Empty

        ' This variable is for testing/development only. It inserts 
        ' the FragCap logic of a particular device directly into 
        ' a generated Es device

        Public XmlEsLogic As System.Xml.XmlElement = Nothing

        ''' <summary>
        ''' The parameter defaults match the field initializers, so New() with no arguments leaves
        ''' all four flags at their declared values.
        ''' </summary>
        Public Sub New(Optional ByVal boolTextPointsAsBlockNumbers As Boolean = False, Optional ByVal boolStaticTextInBackground As Boolean = True, Optional ByVal boolGraduatedFillScaleTextInBackground As Boolean = True, Optional ByVal boolGenerateIndexSheet As Boolean = False)
            Me.TextPointsAsBlockNumbers = boolTextPointsAsBlockNumbers
            Me.StaticTextInBackground = boolStaticTextInBackground
            Me.GraduatedFillScaleTextInBackground = boolGraduatedFillScaleTextInBackground
            Me.GenerateIndexSheet = boolGenerateIndexSheet
        End Sub

    End Class


    ''' <summary>
    ''' Reads one attribute row on demand: each accessor looks up its column on every call, and
    ''' missing values fall back to an empty string or 0. The true and false names parsed from
    ''' PmGenEnumMap are cached in the private fields.
    ''' </summary>
    Public Class PmCompilerAsdBlockAttributeTableEntry
        Public DataRow As DataRow
        Private TrueValue As String = String.Empty
        Private FalseValue As String = String.Empty
        Private EnumValues As SwParameterCollection

        Public Sub New(ByVal dr As DataRow)
            Me.DataRow = dr
        End Sub

        Public Function BlockType() As String
            Return Aldenor.Data.SwDataRow.GetStringValue(Me.DataRow, "BlockType", "", "").Trim
        End Function

        Public Function AttributeName() As String
            Return Aldenor.Data.SwDataRow.GetStringValue(Me.DataRow, "AttributeName", "", "").Trim
        End Function

        Public Function AttributeType() As String
            Return Aldenor.Data.SwDataRow.GetStringValue(Me.DataRow, "AttributeType", "", "").Trim
        End Function

        Public Function GcmBlockAndAttribute() As String
            Return Aldenor.Data.SwDataRow.GetStringValue(Me.DataRow, "GcmBlockAndAttribute", "", "").Trim
        End Function

        Public Function UnitsAttribute() As String
            Return Aldenor.Data.SwDataRow.GetStringValue(Me.DataRow, "UnitsAttribute", "", "").Trim
        End Function

        Public Function Min() As Double
            Return Aldenor.Data.SwDataRow.GetDoubleValue(Me.DataRow, "Min", 0, 0)
        End Function

        Public Function Max() As Double
            Return Aldenor.Data.SwDataRow.GetDoubleValue(Me.DataRow, "Max", 0, 0)
        End Function

        Public Function DataType() As String
            Return Aldenor.Data.SwDataRow.GetStringValue(Me.DataRow, "DataType", "", "").Trim
        End Function

        ''' <summary>
        ''' Maps DataType first and consults the "Type" column only when DataType is none of the
        ''' five listed names. Example: DataType "Integer" gives Analog; an empty DataType with Type
        ''' "Binary" gives Digital; both unknown gives Unknown. Rows typed "string", "date" or
        ''' "misc" also fall through to the Type column.
        ''' </summary>
        Public Function EngineeringPointDataType() As VeltaLiaEngineeringPointDataType
            Select Case DataType.ToLower
                Case "float", "integer"
                    Return VeltaLiaEngineeringPointDataType.Analog

                Case "boolean"
                    Return VeltaLiaEngineeringPointDataType.Digital

                Case "multistate"
                    Return VeltaLiaEngineeringPointDataType.Multistate

                Case "time"
                    Return VeltaLiaEngineeringPointDataType.Time

                Case "enum"
                    Return VeltaLiaEngineeringPointDataType.Enum

                Case Else
                    Dim strType As String = Aldenor.Data.SwDataRow.GetStringValue(Me.DataRow, "Type", "", "").ToLower
                    Select Case strType
                        Case "continuous"
                            Return VeltaLiaEngineeringPointDataType.Analog
                        Case "binary"
                            Return VeltaLiaEngineeringPointDataType.Digital
                        Case "time"
                            Return VeltaLiaEngineeringPointDataType.Time
                    End Select

                    Return VeltaLiaEngineeringPointDataType.Unknown
            End Select
        End Function

        Public Function PmGenAction() As String
            Return Aldenor.Data.SwDataRow.GetStringValue(Me.DataRow, "PmGenAction", "", "").Trim
        End Function

        ''' <summary>
        ''' Unlike the earlier accessors, this one and the three after it do not trim, so
        ''' surrounding spaces are kept.
        ''' </summary>
        Public Function PmGenAssertValue() As String
            Return Aldenor.Data.SwDataRow.GetStringValue(Me.DataRow, "PmGenAssertValue", "", "")
        End Function

        Public Function PmGenSubSwid() As String
            Return Aldenor.Data.SwDataRow.GetStringValue(Me.DataRow, "PmGenSubSwid", "", "")
        End Function

        Public Function PmGenProperty() As String
            Return Aldenor.Data.SwDataRow.GetStringValue(Me.DataRow, "PmGenProperty", "", "")
        End Function

        Public Function PmGenEnumMap() As String
            Return Aldenor.Data.SwDataRow.GetStringValue(Me.DataRow, "PmGenEnumMap", "", "")
        End Function

        ''' <summary>
        ''' True when the exception message column contains anything besides whitespace.
        ''' GenerateLink uses this to block RNET links to that attribute.
        ''' </summary>
        Public Function PmGenIsKnownAttributeException() As Boolean
            Return (PmGenAttributeExceptionMessage.Trim <> String.Empty)
        End Function

        Public Function PmGenAttributeExceptionMessage() As String
            Return Aldenor.Data.SwDataRow.GetStringValue(Me.DataRow, "PmGenAttributeExceptionMessage", "", "")
        End Function

        ''' <summary>
        ''' The map is parsed only while TrueValue is empty. It is read as "name=value" pairs
        ''' separated by ";", and the names whose value is true or false (in any case) are taken.
        ''' Example: with "On=true;Off=false", "On" gives True and "Off" gives False, while "on" or
        ''' "Auto" sets strError and returns False.
        ''' </summary>
        Public Function AttributeValueTextToBoolean(ByVal strAttributeValue As String, ByRef strError As String) As Boolean
            If Me.TrueValue = String.Empty Then
                For Each sw As SwParameter In SwParameterCollection.FromString(Me.PmGenEnumMap, ";", "=")
                    If sw.ParameterValue.ToLower = "true" Then
                        Me.TrueValue = sw.ParameterName
                    ElseIf sw.ParameterValue.ToLower = "false" Then
                        Me.FalseValue = sw.ParameterName
                    End If
                Next
            End If

            ' The attribute text is compared exactly, so case and surrounding spaces must match
            ' the map name.
            If strAttributeValue = Me.TrueValue Then
                Return True
            ElseIf strAttributeValue = Me.FalseValue Then
                Return False
            Else
                strError = "Unknown Boolean Attribute Value '" + strAttributeValue + "'"
                Return False
            End If
        End Function

        ''' <summary>
        ''' Matches the trimmed attribute text against the map names ignoring case and returns the
        ''' mapped value. Example: with "Auto=0;Hand=1", the input " hand " gives "1". An unmatched
        ''' value sets strError and returns empty.
        ''' </summary>
        Private Function AttributeValueTextToNiagaraEnumValue(ByVal strAttributeValue As String, ByRef strError As String) As String
            If Me.EnumValues Is Nothing Then Me.EnumValues = SwParameterCollection.FromString(Me.PmGenEnumMap, ";", "=")

            For Each sw As SwParameter In SwParameterCollection.FromString(Me.PmGenEnumMap, ";", "=")
                If sw.ParameterName.ToLower = strAttributeValue.Trim.ToLower Then
                    Return sw.ParameterValue
                End If
            Next

            strError = "Unknown Boolean Attribute Value '" + strAttributeValue + "'"
            Return String.Empty
        End Function

        ''' <summary>
        ''' Converts according to the row's DataType, ignoring case. Empty is also a valid result
        ''' for empty boolean text and for "misc", so callers must check strError rather than the
        ''' return value to detect failure.
        ''' </summary>
        Public Function AttributeValueTextToNiagaraXmlValue(ByVal strAttributeValue As String, ByRef strError As String) As String
            Select Case Me.DataType.ToLower
                Case "float", "integer"
                    ' An empty numeric value becomes "0". Otherwise only the text before the first
                    ' space is kept, so "72.5 degF" gives "72.5", and a value with no space is
                    ' passed through as given.
                    If Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode.ValueIsEmpty(strAttributeValue) Then Return "0"

                    Return Aldenor.Types.SwString.StrLeftBeforeString(strAttributeValue, " ", strAttributeValue)

                Case "boolean"
                    ' Empty boolean text returns empty without an error, before the map is
                    ' consulted.
                    If strAttributeValue = String.Empty Then Return String.Empty
                    Dim boolValue As Boolean = AttributeValueTextToBoolean(strAttributeValue, strError)
                    ' strError is ByRef and is tested here after the call, so a caller that passes
                    ' it in already non-empty gets empty back even for a valid value. Callers
                    ' should pass an empty strError.
                    If strError <> String.Empty Then Return String.Empty
                    ' Boolean.ToString gives "True" or "False", which becomes "true" or "false"
                    ' here.
                    Return boolValue.ToString.ToLower

                Case "enum"
                    Dim strNiagaraEnumValue As String = AttributeValueTextToNiagaraEnumValue(strAttributeValue, strError)
                    If strError <> String.Empty Then Return String.Empty

                    Return strNiagaraEnumValue

                Case "string"
                    ' Unprintable characters are removed before the text is escaped for XML.
                    Return Aldenor.Types.SwString.StrXml(Aldenor.Types.SwString.StrRemoveUnprintableCharacters(strAttributeValue, True, True))

                Case "date"
                    Dim dateValue As Date = Aldenor.Types.SwDate.Parse(strAttributeValue)
                    ' A parse failure sets strError and returns an empty string.
                    If Aldenor.Types.SwDate.IsEmptyDate(dateValue) Then
                        strError = "Unable to parse date value '" + strAttributeValue + "'"
                        Return String.Empty
                    End If

                    Return Aldenor.Types.SwDate.Format(dateValue, "yyyy-mm-dd")


                Case "time"
                    Dim timeValue As Date = Aldenor.Types.SwDate.Parse(strAttributeValue)
                    ' As with dates, a failed parse sets strError and returns an empty string.
                    If Aldenor.Types.SwDate.IsEmptyDate(timeValue) Then
                        strError = "Unable to parse time value '" + strAttributeValue + "'"
                        Return String.Empty
                    End If

                    Return Aldenor.Types.SwDate.Format(timeValue, "hh:mm")

                Case "misc"
                    ' "misc" attributes produce no value and no error.
                    Return String.Empty

                Case Else
                    ' An unknown DataType, including an empty one, reports the row's
                    ' GcmBlockAndAttribute so the row can be found.
                    strError = "Unrecognized data type '" + Me.DataType + "' in AttributeTableEntry for " + Me.GcmBlockAndAttribute
                    Return String.Empty
            End Select
        End Function

    End Class
End Namespace
