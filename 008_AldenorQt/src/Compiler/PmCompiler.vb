' Resolves block-type and attribute pairs to rows of a shared lookup table, and builds template
' point lists for ASD devices from that same table. Each lookup forms a key of StrLeft(blockType,
' 5), a dot and StrLeft(attribute, 5), searches column GcmBlockAndAttribute with it, and either
' wraps the row in an entry object, returns the row itself, or returns Nothing with strError set.
' The second class only groups report-code enums, whose values fall in bands: 0 none, 1000s
' normal, 2000s user review, 8000s errors and 9000s system errors.
Option Strict Off
Namespace Compiler

    ' ===========================================================================================================

    Public Class PmCompilerAsdBlockAttributeTable
        ''' <summary>
        ''' Every method reads this field, and it is set only by the constructor or by direct
        ''' assignment, since it is public. If it is Nothing, each method fails with a
        ''' NullReferenceException on its first use of the table.
        ''' </summary>
        Public ltLookupTable As Data.SwLookupTable

        Public Sub New(ByVal lt As Data.SwLookupTable)
            ltLookupTable = lt
        End Sub


        ''' <summary>
        ''' strError goes ByRef to FindRow, but when no row comes back it is overwritten with this
        ''' method's own message, so any text FindRow set is lost. On failure the result is Nothing,
        ''' so callers must test it before use.
        ''' </summary>
        Public Function GetEntry(ByVal strBlockType As String, ByVal strBlockAttribute As String, _
            ByRef strError As String _
            ) As PmCompilerAsdBlockAttributeTableEntry

            Dim dr As DataRow
            Dim strKey As String

            ' The key is always the two StrLeft results joined by a single dot, and it must match
            ' the GcmBlockAndAttribute column exactly for a row to be found.
            strKey = Global.Aldenor.Types.SwString.StrLeft(strBlockType, 5) + "." + _
                     Global.Aldenor.Types.SwString.StrLeft(strBlockAttribute, 5)

            dr = ltLookupTable.FindRow("GcmBlockAndAttribute", strKey, strError)
            If dr Is Nothing Then
                strError = "Unable to find Asd Block Attribute Table record for " + strKey
                Return Nothing
            End If

            Return New PmCompilerAsdBlockAttributeTableEntry(dr)
        End Function


        ''' <summary>
        ''' Builds the same key as the string overload from the node's ParentBlock.BlockType.Value
        ''' and AttributeName.Value. If ParentBlock or either value holder is Nothing, it throws
        ''' before any lookup is made.
        ''' </summary>
        Public Function GetEntry( _
            ByVal attr As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode, _
            ByRef strError As String _
            ) As PmCompilerAsdBlockAttributeTableEntry

            Dim dr As DataRow
            Dim strKey As String

            strKey = Global.Aldenor.Types.SwString.StrLeft(attr.ParentBlock.BlockType.Value, 5) + "." + _
                     Global.Aldenor.Types.SwString.StrLeft(attr.AttributeName.Value, 5)

            dr = ltLookupTable.FindRow("GcmBlockAndAttribute", strKey, strError)
            If dr Is Nothing Then
                strError = "Unable to find Asd Block Attribute Table record for " + strKey
                Return Nothing
            End If

            Return New PmCompilerAsdBlockAttributeTableEntry(dr)
        End Function


        ''' <summary>
        ''' Keys on the PointInfo's BlockType and BlockAttribute strings, and returns Nothing with
        ''' the same message when no row matches.
        ''' </summary>
        Public Function GetEntry( _
            ByVal ptInfo As Aldenor.Qt.Node.Devices.Signal.VeltaLiaSignalProjectTree.PointInfo, _
            ByRef strError As String _
            ) As PmCompilerAsdBlockAttributeTableEntry

            Dim dr As DataRow
            Dim strKey As String

            strKey = Global.Aldenor.Types.SwString.StrLeft(ptInfo.BlockType, 5) + "." + _
                     Global.Aldenor.Types.SwString.StrLeft(ptInfo.BlockAttribute, 5)

            dr = ltLookupTable.FindRow("GcmBlockAndAttribute", strKey, strError)
            If dr Is Nothing Then
                strError = "Unable to find Asd Block Attribute Table record for " + strKey
                Return Nothing
            End If

            Return New PmCompilerAsdBlockAttributeTableEntry(dr)
        End Function


        ''' <summary>
        ''' Uses the same key and failure handling as GetEntry, but hands back the raw DataRow
        ''' instead of wrapping it in a PmCompilerAsdBlockAttributeTableEntry.
        ''' </summary>
        Public Function GetDataRow(ByVal strBlockType As String, ByVal strBlockAttribute As String, _
                                   ByRef strError As String _
                                   ) As DataRow

            Dim dr As DataRow
            Dim strKey As String

            strKey = Global.Aldenor.Types.SwString.StrLeft(strBlockType, 5) + "." + _
                     Global.Aldenor.Types.SwString.StrLeft(strBlockAttribute, 5)

            dr = ltLookupTable.FindRow("GcmBlockAndAttribute", strKey, strError)
            If dr Is Nothing Then
                strError = "Unable to find Asd Block Attribute Table record for " + strKey
                Return Nothing
            End If

            Return dr
        End Function


        Public Function GetTemplateAsdPointList(ByVal device As Qt.Node.Devices.Asd.VeltaLiaAsdDeviceNode) As PmToBeMoved.AsdPointList
            Dim aptl As New PmToBeMoved.AsdPointList()
            Dim dv As DataView
            Dim strFilter As String
            Dim drv As DataRowView
            Dim dr As DataRow
            Dim pt As PmToBeMoved.AsdPoint
            Dim strTemp As String

            ' Dynamic Points
            dv = New DataView( ltLookupTable.DataTable)

            ' The filter text is built by concatenation. For example, a converted type X gives
            ' "BlockType = 'X' AND (AttributeType = 'I' OR AttributeType = 'O')".
            strFilter = "BlockType = '" + Node.Devices.Asd.VeltaLiaAsdDeviceNode.AsdDeviceTypeToGcmBlockType(device.AsdDeviceType.Value) + "'"
            strFilter = strFilter + " AND (AttributeType = 'I' OR AttributeType = 'O')"
            dv.RowFilter = strFilter
            For Each drv In dv
                ' drv.Row is the table's own DataRow, not a copy, so each point shares that row
                ' with the lookup table.
                dr = drv.Row
                strTemp = Data.SwDataRow.GetStringValue(dr, "AttributeName", "", "")
                ' One string serves both as the constructor argument and as AsdPhysicalPointName,
                ' so the two start out equal.
                pt = New PmToBeMoved.AsdPoint(strTemp)
                pt.AsdPhysicalPointName = strTemp
                ' The point keeps its source row and its owning device, linking each template
                ' point back to both.
                pt.StandardGcmBlockMappingDataRow = dr
                pt.ParentDevice = device
                aptl.Add(pt)
            Next

            Return aptl
        End Function

    End Class


    ''' <summary>
    ''' Holds only enums and no logic. Each public enum repeats the band values (None, Normal,
    ''' ReviewUser, ReviewSystem, Error, SystemError) and adds specific codes just above a band's
    ''' base.
    ''' </summary>
    Public Class VeltaLiaCompilerReportCodes

        ''' <summary>
        ''' Private, so code outside this class cannot name it. Its values match the shared band
        ''' bases used by the public enums.
        ''' </summary>
        Private Enum ReportCode
            None = 0
            Normal = 1000
            ReviewUser = 2000
            ReviewSystem = 3000
            [Error] = 8000
            SystemError = 9000
        End Enum

        ''' <summary>
        ''' The two specific normal codes, 1001 and 1002, mark which source a screen was generated
        ''' from.
        ''' </summary>
        Enum VeltaLiaScreenReportCode
            None = 0
            Normal = 1000
            NormalGeneratedFromSignalMonitorFile = 1001
            NormalGeneratedFromPmPage = 1002
            ReviewUser = 2000
            ReviewSystem = 3000
            [Error] = 8000
            SystemError = 9000
        End Enum

        ''' <summary>
        ''' The specific values are not contiguous: the normal codes skip 1005 and 1006, so code
        ''' must not step through them by adding one. The error codes run from 8001 to 8021 without
        ''' gaps.
        ''' </summary>
        Enum LinkablePointReportCode
            None = 0

            Normal = 1000
            NormalLinked = 1001
            NormalLinkedToGcmAttribute = 1002
            NormalLinkedToBacnetObject = 1003
            NormalLinkedToAsdPoint = 1004
            NormalLinkedToStationSwid = 1007
            NormalLinkedToLogicBlock = 1008
            NormalLinkedToScreen = 1009
            NormalLinkedToSignalScreen = 1010
            NormalLinkedToSetpoint = 1011
            NormalLinkedToSchedule = 1012
            NormalLinkedToLcmAttribute = 1013
            NormalLinkedToGcmSerialBlock = 1014

            ReviewUser = 2000
            ReviewSystem = 3000

            [Error] = 8000
            ErrorMissingData = 8001
            ErrorUnableToFindGcmAttribute = 8002
            ErrorUnableToFindSignalPoint = 8003
            ErrorUnableToFindAsdDevice = 8004
            ErrorGcmAttributeHasNoMappingSwid = 8005
            ErrorBacnetObjectNotSpecified = 8006
            ErrorBacnetObjectNotGenerated = 8007
            ErrorAsdPointNotSpecified = 8008
            ErrorAsdPointNotGenerated = 8009
            ErrorAsdPointMissingData = 8010
            ErrorSignalPointInfoNotFound = 8011
            ErrorUnableToResolveLpid = 8012
            ErrorLogicBlockNotSpecified = 8013
            ErrorLogicBlockOutputError = 8014
            ErrorScheduleNotSpecified = 8015
            ErrorGcmAttributeHasUnlinkableDataType = 8016
            ErrorUnableToFindLcmAttribute = 8017

            ErrorLcmAttributeWasNotGenerated = 8018
            ErrorUnableToFindSignalPanel = 8019
            ErrorUnableToFindGcmByNetAndNumber = 8020
            ErrorSignalAnalogBitmapLinkedToNonAnalogValue = 8021

            SystemError = 9000
        End Enum

        ''' <summary>
        ''' Error codes start at 8002, and 8001 is not defined. SystemErrorMissingFunctionality is
        ''' the only specific code in the 9000 band.
        ''' </summary>
        Enum AsdBlockReportCode
            None = 0
            Normal = 1000
            NormalBlockGenerated = 1001
            NormalSendBlockInputsNoted = 1002    ' don't review this
            ReviewUser = 2000
            ReviewNotGeneratingBlockByRequest = 2001
            ReviewSystem = 3000  
            [Error] = 8000
            ErrorDataNotFound = 8002
            ErrorSupersedeActionUnknown = 8003
            ErrorSupersedeActionUnexpected = 8004
            ErrorCannotFindDeviceObjectForDeviceBlock = 8005
            ErrorCannotCreateContainer = 8006  ' 9/26/03
            ErrorBlockNotCreated = 8007      ' 9/28/03

            ' This is error -- when user wants an LON ASD block in PM but there is no LON xml specified.  06/07/05
            ErrorLonProfileNotSpecified = 8008

            ' This is error -- when PM Poll Block logic to generate BLCreate() with PtrTo()/Read() in node address is not valid 09/29/06
            ErrorPollBlockNodeAddressInvalid = 8009

            ' This is error -- when PM Poll Block GCM/CMS control object not found in logic base 07/01/05
            ErrorPollBlockGcmLink = 8010

            SystemError = 9000
            SystemErrorMissingFunctionality = 9001
        End Enum

        ''' <summary>
        ''' This enum departs from the shared bands: Unfinished codes sit at 900, below Normal, 3000
        ''' means Warnings, and ReviewSystem moves to 4000. A range check written for the other
        ''' enums, such as treating 3000 as system review, does not fit here.
        ''' </summary>
        Enum AsdAttributeReportCode
            None = 0

            Unfinished = 900
            UnfinishedInputIsConstant = 901

            Normal = 1000
            NormalAssertionPassed = 1001
            NormalInputIsNotLinked = 1002
            NormalInputIsConstant = 1003
            NormalInputLinkedOk = 1004
            NormalAttributeIgnored = 1005
            NormalOutputLinkable = 1006
            NormalParameterEmitedToBlock = 1007
            NormalConstantInputSetAsDefaultInBlock = 1008
            NormalInputLinkedToGlobalValue = 1009
            NormalInputLinkedOkOutOfStation = 1010
            NormalOutputLinkableToLonDirect = 1011
            NormalOutputLinkableToLonEnumOutput = 1012
            NormalOutputLinkableToLonDemuxOutput = 1013
            NormalLonNciInputNeverLinked = 1014
            NormalSnetAttributeLinkedToRnet = 1015

            ReviewUser = 2000
            ReviewNotGeneratingAttributeByRequest = 2001
            ReviewGeneratingSupersededLink = 2002
            ReviewLonEnumSnvtOnDi = 2003
            ReviewLonNumericSnvtOnDi = 2004

            Warnings = 3000
            WarningEmptyAttributeValue = 3001

            ReviewSystem = 4000
            ReviewAttributeDefinedAsNotImplemented = 4001

            [Error] = 8000
            ErrorDataNotFound = 8002
            ErrorAssertionFailed = 8003
            ErrorSupersedeActionUnknown = 8004
            ErrorNotYetImplemented = 8005
            ErrorWeekBlockHasOnOffTimeEqual = 8006
            ErrorSgcmInputIsConstant = 8007
            ErrorNumericSnvtOnSimDI = 8008
            ErrorLonPtrToNci = 8009
            ErrorLonNciNotSimpleType = 8010

            ''' <summary>
            ''' The comment below explains that this code is still produced by validation even
            ''' though its message is reported only as information.
            ''' </summary>
            ErrorLonNvOutputOnSimInput = 8011
            ' If simulated input is linked to any LON NV output -- error because
            ' any LON Data Entry can be overridden resulting in values overwriting
            ' the simulation input.  Can't use LON external references instead
            ' because those outputs can be a target of an LON link.  This error
            ' message is disabled in PmCompiler.GenerateReportText() (set to info
            ' reporting goup) but validation is enabled.  Enabling this error message
            ' will result in multiple trips back to the logic base to correct links.

            SystemError = 9000
            ''' <summary>
            ''' Despite its Error prefix, this value is 9001, so any band check on the value puts it
            ''' in the system-error band.
            ''' </summary>
            ErrorInvalidPmGenAction = 9001
        End Enum

        ''' <summary>
        ''' Apart from the bases, it defines five normal codes, two user-review codes and two error
        ''' codes.
        ''' </summary>
        Enum SignalBlockReportCode
            None = 0

            Normal = 1000
            NormalBlockGeneratedInBackground = 1001
            NormalMonitorFileLinkGeneratedInGxPage = 1002
            NormalGxBarGraphGeneratedInGxPage = 1003
            NormalGxTextGeneratedInGxPage = 1004
            NormalBlockNotVisible = 1005


            ReviewUser = 2000
            ReviewGxLinkHasNoLpidSpecified = 2001
            ReviewBlockHasBadSize = 2002

            ReviewSystem = 3000

            [Error] = 8000
            ErrorMonitorFileLinkScreenNotFound = 8001
            ErrorBitmapFileNotFound = 8002

            SystemError = 9000
        End Enum


        ''' <summary>
        ''' The two normal codes tell apart constant setpoints and override setpoints. The error
        ''' codes run from 8002 to 8006.
        ''' </summary>
        Enum SetpointReportCode
            None = 0

            Normal = 1000
            NormalConstantSetpointGenerated = 1001
            NormalOverrideSetpointGenerated = 1002

            ReviewUser = 2000
            ReviewSetpointNotGeneratedByRequest = 2001

            ReviewSystem = 3000

            [Error] = 8000
            ErrorDataNotFound = 8002
            ErrorUncObjectNotFoundToLink = 8003
            ErrorUncParentSwidNotSpecified = 8004
            ErrorUncNotFound = 8005
            ErrorUnableToCreateUncLogicContainer = 8006

            SystemError = 9000
        End Enum


        ''' <summary>
        ''' 8004 is declared before 8003, but only the assigned values matter, so declaration order
        ''' has no effect on comparisons.
        ''' </summary>
        Enum DeviceReportCode
            None = 0

            Normal = 1000
            NormalGeneratedAsdFromGcm = 1001
            NormalGeneratedBacnetFromObjectList = 1002
            NormalGeneratedAsdFromPointList = 1003

            ReviewUser = 2000
            ReviewSystem = 3000

            [Error] = 8000
            ErrorUnableToFindDeviceSheet = 8001
            ErrorFoundMulitpleDeviceSheets = 8002
            ErrorUnableToFindDeviceForGcmBlock = 8004
            ErrorNoBacnetObjectList = 8003

            SystemError = 9000
        End Enum

    End Class
End Namespace
