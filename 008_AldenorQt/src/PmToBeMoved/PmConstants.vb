' Defines numeric status and type codes for customer accounts, customer orders, order files and
' drone tasks, plus shared functions that convert between order file types, block formats and
' short device-type strings. The conversions chain in one direction: an order file type becomes a
' block format, and the block format becomes a device-type string. The reverse function maps a
' device-type string back to a single representative file type, so a round trip does not always
' return the value it started with.
Imports Aldenor.Qt.Node.Devices

Namespace PmToBeMoved
    Public Class PmConstants

        Public Const EmailFrom As String = "services@pm-mail.example"
        Public Const EmailCc As String = "services@pm-mail.example"
        Public Const EmailAdmins As String = "services@pm-mail.example"

        'Customer Accounts
        Public Enum CustomerAccountStatus
            Unknown = 0
            Pending = 1
            [Active] = 2
            Inactive = 3
        End Enum

        'Customer Orders
        Public Enum CustomerOrderStatus
            Unknown = 0
            Open = 1
            Submitted = 2
            Cancelled = 3
            ''' <summary>
            ''' No member has the value 4, so casting the integer 4 to this enum gives a value that
            ''' has no name.
            ''' </summary>
            [Completed] = 5
            Deleted = 6
        End Enum

        ''' <summary>
        ''' The explicit values do not follow declaration order (GcmBlk = 8 comes right after
        ''' GcmText = 1), so code must rely on member names or explicit values and never on
        ''' position.
        ''' </summary>
        Public Enum CustomerOrderFileType
            Unknown = 0
            GcmText = 1
            GcmBlk = 8
            LcmText = 2
            LcmBlk = 9
            LncText = 7
            LncBlk = 10
            MzText = 3
            MzBinary = 4
            PemText = 5
            PemBinary = 6
        End Enum

        Public Enum CustomerOrderFileStatus
            Unknown = 0
            ToBeAnalyzed = 1
            AnalyzeWarning = 2
            AnalyzeError = 3
            Ready = 4
            Processing = 5
            CompletedOK = 6
            CompletedWithWarnings = 7
            CompletedWithError = 8
            Cancelled = 9
            Deleted = 10
        End Enum


#Region "Conversion"

        ''' <summary>
        ''' Text and block variants of a family map to the same format, and Lnc files map to Gcm.
        ''' Unknown and any undefined numeric value both fall through to None.
        ''' </summary>
        Public Shared Function CustomerOrderFileTypeToPmBlockFormat(ByVal intCustomerOrderFileType As CustomerOrderFileType) As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockFormat
            Select Case intCustomerOrderFileType
                Case CustomerOrderFileType.Unknown
                    Return Asd.AsdBlocks.VeltaLiaAsdBlockFormat.None
                Case CustomerOrderFileType.GcmBlk, CustomerOrderFileType.GcmText, CustomerOrderFileType.LncBlk, CustomerOrderFileType.LncText
                    Return Asd.AsdBlocks.VeltaLiaAsdBlockFormat.Gcm
                Case CustomerOrderFileType.MzBinary, CustomerOrderFileType.MzText
                    Return Asd.AsdBlocks.VeltaLiaAsdBlockFormat.Microzone
                Case CustomerOrderFileType.PemBinary, CustomerOrderFileType.PemText
                    Return Asd.AsdBlocks.VeltaLiaAsdBlockFormat.Pem
                Case CustomerOrderFileType.LcmBlk, CustomerOrderFileType.LcmText
                    Return Asd.AsdBlocks.VeltaLiaAsdBlockFormat.Lcm
                Case Else
                    Return Asd.AsdBlocks.VeltaLiaAsdBlockFormat.None
            End Select
        End Function

        ''' <summary>
        ''' The result starts out empty, so Select Case returns an empty string for None and for any
        ''' format not listed here.
        ''' </summary>
        Public Shared Function VeltaLiaAsdBlockFormatToDeviceTypeString(ByVal intPmBlockFormat As Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockFormat) As String
            Dim strDeviceType As String

            strDeviceType = String.Empty
            Select Case intPmBlockFormat
                Case Asd.AsdBlocks.VeltaLiaAsdBlockFormat.Gcm
                    strDeviceType = "GCM"
                Case Asd.AsdBlocks.VeltaLiaAsdBlockFormat.Microzone
                    strDeviceType = "MZ"
                Case Asd.AsdBlocks.VeltaLiaAsdBlockFormat.Pem
                    strDeviceType = "PEM"
                Case Asd.AsdBlocks.VeltaLiaAsdBlockFormat.Lcm
                    strDeviceType = "LCM"
                Case Asd.AsdBlocks.VeltaLiaAsdBlockFormat.None
                    strDeviceType = String.Empty
            End Select
            Return strDeviceType
        End Function

        ''' <summary>
        ''' For example, LncText becomes Gcm and then "GCM". Passing "GCM" to
        ''' DeviceTypeStringToCustomerOrderFileType then gives GcmBlk, not LncText.
        ''' </summary>
        Public Shared Function CustomerOrderFileTypeToDeviceTypeString(ByVal intCustomerOrderFileType As CustomerOrderFileType) As String
            Return VeltaLiaAsdBlockFormatToDeviceTypeString(CustomerOrderFileTypeToPmBlockFormat(intCustomerOrderFileType))
        End Function

        ''' <summary>
        ''' String matching follows the project's Option Compare setting, so under binary compare
        ''' "gcm" yields Unknown. Both "MZ" and "MZ2" map to MzText. GCM and LCM map to their block
        ''' variants, while MZ and PEM map to their text variants.
        ''' </summary>
        Public Shared Function DeviceTypeStringToCustomerOrderFileType(ByVal strDeviceType As String) As CustomerOrderFileType
            Select Case strDeviceType
                Case "GCM"
                    Return CustomerOrderFileType.GcmBlk
                Case "LCM"
                    Return CustomerOrderFileType.LcmBlk
                Case "MZ", "MZ2"
                    Return CustomerOrderFileType.MzText
                Case "PEM"
                    Return CustomerOrderFileType.PemText
                Case Else
                    Return CustomerOrderFileType.Unknown
            End Select
        End Function

#End Region

        Public Enum DroneTaskNames
            Unknown = 0
            NewCustomerAccountAck = 101
            AnalyzeSourceFile = 102
            CompleteOrder = 103
            ProcessSourceFile = 201
        End Enum

        Public Enum DroneTaskStatus
            Unknown = 0
            Posted = 1
            Processing = 2
            Failed = 3
            Completed = 4
        End Enum

        Public Enum DroneCycleType

            Unknown = 0

            ShortCycle = 1

            LongCycle = 2

            AllCycle = 255

        End Enum

    End Class
End Namespace
