''' -----------------------------------------------------------------------------
''' Project	 : Aldenor.Applications.DesignerSuite
''' Class	 : DsVsdDeviceGeneratedBase
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' This is a base class for the class; it contains all of the
''' attributes and methods generated for the class.  Custom code
''' and attributes should not be added to this class.  The Device
''' class is derived from this one, and all custom code and attributes
''' should be added there.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class DsVsdDeviceGeneratedBase

    '---------------------------------------------------------------------------
    ' Member variables
    '---------------------------------------------------------------------------
    Dim mvarDevice As String
    ''' <summary>
    ''' Until they are set, the string fields hold Nothing and mvarDeviceType holds 0.
    ''' DsVsdDevice.ToString writes Nothing as empty text.
    ''' </summary>
    Dim mvarPartNum As String
    Dim mvarDeviceType As Integer
    Dim mvarAIData As String
    Dim mvarAOData As String
    Dim mvarDIData As String
    Dim mvarDOData As String
    Dim mvarLCM As String

    '---------------------------------------------------------------------------
    ' Attributes for Device
    '---------------------------------------------------------------------------
    Public Overridable Property Device() As String
        Get
            Device = mvarDevice
        End Get
        Set(ByVal Value As String)
            mvarDevice = Value
        End Set
    End Property
    Public Overridable Property PartNum() As String
        Get
            PartNum = mvarPartNum
        End Get
        Set(ByVal Value As String)
            mvarPartNum = Value
        End Set
    End Property
    ''' <summary>
    ''' When a row is loaded, Val turns non-numeric text into 0 here.
    ''' </summary>
    Public Overridable Property DeviceType() As Integer
        Get
            DeviceType = mvarDeviceType
        End Get
        Set(ByVal Value As Integer)
            mvarDeviceType = Value
        End Set
    End Property
    ''' <summary>
    ''' GetDataField chooses among AIData, AOData, DIData and DOData by a two-letter prefix.
    ''' </summary>
    Public Overridable Property AIData() As String
        Get
            AIData = mvarAIData
        End Get
        Set(ByVal Value As String)
            mvarAIData = Value
        End Set
    End Property
    Public Overridable Property AOData() As String
        Get
            AOData = mvarAOData
        End Get
        Set(ByVal Value As String)
            mvarAOData = Value
        End Set
    End Property
    Public Overridable Property DIData() As String
        Get
            DIData = mvarDIData
        End Get
        Set(ByVal Value As String)
            mvarDIData = Value
        End Set
    End Property
    Public Overridable Property DOData() As String
        Get
            DOData = mvarDOData
        End Get
        Set(ByVal Value As String)
            mvarDOData = Value
        End Set
    End Property
    Public Overridable Property LCM() As String
        Get
            LCM = mvarLCM
        End Get
        Set(ByVal Value As String)
            mvarLCM = Value
        End Set
    End Property

End Class
