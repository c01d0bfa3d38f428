''' <summary>
''' Holds the outcome of reading an ASD block log for one device: a validity flag with error text,
''' the network and device identity, expected, found and scanned block counts, and a completion
''' flag. The constructor creates a Gcm-format block list and a VeltaLiaAsdBlockVeoInfo built with
''' 10, so neither starts as Nothing.
''' </summary>
Public Class VeltaLiaAsdBlockLogInfo

    Public Overridable Property IsValid As Boolean
    Public Overridable Property ErrorMessage As String
    Public Overridable Property NetworkName As String
    Public Overridable Property DeviceType As String
    Public Overridable Property DeviceNumber As Integer
    Public Overridable Property BlockCountExpected As Integer
    Public Overridable Property BlockCountFound As Integer
    Public Overridable Property BlockCountScanned As Integer
    Public Overridable Property Blocks As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockList
    Public Overridable Property IsBlockDataComplete As Boolean
    Public Overridable Property VeltaLiaAsdBlockVeoInfo As VeltaLiaAsdBlockVeoInfo

    Public Sub New()
        Blocks = New Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockList(Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockFormat.Gcm)
        Me.VeltaLiaAsdBlockVeoInfo = New VeltaLiaAsdBlockVeoInfo(10)
    End Sub

End Class
