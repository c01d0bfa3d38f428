' Holds the flags, counters, names and block data gathered from reading one device's ASD block
' log. Each property only stores and returns its backing field. No property checks any other, so a
' rule such as found not exceeding expected, or completeness matching the counts, must be kept by
' the code that sets them. The reference properties stay Nothing here until a derived constructor,
' such as PmAsdBlockLogInfo's, or a caller assigns them.
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks

Public Class PmAsdBlockLogInfoGeneratedBase
    ''' <summary>
    ''' A Boolean field starts False, so a fresh object reads as not valid until it is set.
    ''' </summary>
    Private mvarIsValid As Boolean 'local copy
    Public Overridable Property IsValid() As Boolean
        Get
            Return Me.mvarIsValid
        End Get
        Set(ByVal Value As Boolean)
            Me.mvarIsValid = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing here clears this when IsValid is later set to True.
    ''' </summary>
    Private mvarErrorMessage As String 'local copy
    Public Overridable Property ErrorMessage() As String
        Get
            Return Me.mvarErrorMessage
        End Get
        Set(ByVal Value As String)
            Me.mvarErrorMessage = Value
        End Set
    End Property

    Private mvarNetworkName As String 'local copy
    Public Overridable Property NetworkName() As String
        Get
            Return Me.mvarNetworkName
        End Get
        Set(ByVal Value As String)
            Me.mvarNetworkName = Value
        End Set
    End Property

    Private mvarDeviceType As String 'local copy
    Public Overridable Property DeviceType() As String
        Get
            Return Me.mvarDeviceType
        End Get
        Set(ByVal Value As String)
            Me.mvarDeviceType = Value
        End Set
    End Property

    Private mvarDeviceNumber As Integer 'local copy
    Public Overridable Property DeviceNumber() As Integer
        Get
            Return Me.mvarDeviceNumber
        End Get
        Set(ByVal Value As Integer)
            Me.mvarDeviceNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' The three block counts all start at 0 and are set independently of each other and of Blocks.
    ''' </summary>
    Private mvarBlockCountExpected As Integer 'local copy
    Public Overridable Property BlockCountExpected() As Integer
        Get
            Return Me.mvarBlockCountExpected
        End Get
        Set(ByVal Value As Integer)
            Me.mvarBlockCountExpected = Value
        End Set
    End Property

    Private mvarBlockCountFound As Integer 'local copy
    Public Overridable Property BlockCountFound() As Integer
        Get
            Return Me.mvarBlockCountFound
        End Get
        Set(ByVal Value As Integer)
            Me.mvarBlockCountFound = Value
        End Set
    End Property

    Private mvarBlockCountScanned As Integer 'local copy
    Public Overridable Property BlockCountScanned() As Integer
        Get
            Return Me.mvarBlockCountScanned
        End Get
        Set(ByVal Value As Integer)
            Me.mvarBlockCountScanned = Value
        End Set
    End Property

    ''' <summary>
    ''' This stays Nothing unless a derived class or caller assigns a list.
    ''' </summary>
    Private mvarBlocks As VeltaLiaAsdBlockList 'local copy
    Public Overridable Property Blocks() As VeltaLiaAsdBlockList
        Get
            Return Me.mvarBlocks
        End Get
        Set(ByVal Value As VeltaLiaAsdBlockList)
            Me.mvarBlocks = Value
        End Set
    End Property

    ''' <summary>
    ''' This is not derived from the counts or from Blocks.
    ''' </summary>
    Private mvarIsBlockDataComplete As Boolean 'local copy
    Public Overridable Property IsBlockDataComplete() As Boolean
        Get
            Return Me.mvarIsBlockDataComplete
        End Get
        Set(ByVal Value As Boolean)
            Me.mvarIsBlockDataComplete = Value
        End Set
    End Property

    ''' <summary>
    ''' This is Nothing by default; PmAsdBlockLogInfo's constructor assigns one built with 10.
    ''' </summary>
    Private mvarVeoInfo As VeoInfo
    Public Overridable Property VeoInfo() As VeoInfo
        Get
            Return Me.mvarVeoInfo
        End Get
        Set(ByVal Value As VeoInfo)
            Me.mvarVeoInfo = Value
        End Set
    End Property

End Class
