''' <summary>
''' Groups the flow, pressure, capacity and thermal values of one valve application as independent
''' get/set properties, with no calculation or validation between them. The five-argument
''' constructor fills flow, the three pressures and CvKvs in one call. Pipe size, actual
''' differential pressure, power and temperature difference keep their defaults until a caller sets
''' them.
''' </summary>
Public Class ValveApplicationParameters
#Region "Variables"
    Private mvarFlow As Double
    Private mvarInletPressure As Double
    Private mvarOutletPressure As Double
    ''' <summary>
    ''' Backs the DifferentialPressure property, not ActualDifferentialPressure. Neither value is
    ''' derived from the inlet and outlet pressures, so either can differ from their difference.
    ''' </summary>
    Private mvarDeltaPressure As Double
    Private mvarCvKvs As Double
    ''' <summary>
    ''' Held as text rather than a number and is Nothing until assigned.
    ''' </summary>
    Private mvarPipeSize As String
    Private mvarActualDifferentialPressure As Double
    Private mvarPower As Double
    Private mvarDeltaTemp As Double
#End Region
#Region "Properties"
    Public Property DeltaTemp() As Double
        Get
            Return mvarDeltaTemp
        End Get
        Set(Value As Double)
            mvarDeltaTemp = Value
        End Set
    End Property
    Public Property Power() As Double
        Get
            Return mvarPower
        End Get
        Set(Value As Double)
            mvarPower = Value
        End Set
    End Property
    Public Property ActualDifferentialPressure() As Double
        Get
            Return mvarActualDifferentialPressure
        End Get
        Set(Value As Double)
            mvarActualDifferentialPressure = Value
        End Set
    End Property
    Public Property CvKvs() As Double
        Get
            Return mvarCvKvs
        End Get
        Set(Value As Double)
            mvarCvKvs = Value
        End Set
    End Property
    Public Property PipeSize() As String
        Get
            Return mvarPipeSize
        End Get
        Set(Value As String)
            mvarPipeSize = Value
        End Set
    End Property
    Public Property DifferentialPressure() As Double
        Get
            Return mvarDeltaPressure
        End Get
        Set(Value As Double)
            mvarDeltaPressure = Value
        End Set
    End Property
    Public Property OutletPressure() As Double
        Get
            Return mvarOutletPressure
        End Get
        Set(Value As Double)
            mvarOutletPressure = Value
        End Set
    End Property
    Public Property InletPressure() As Double
        Get
            Return mvarInletPressure
        End Get
        Set(Value As Double)
            mvarInletPressure = Value
        End Set
    End Property
    Public Property Flow() As Double
        Get
            Return mvarFlow
        End Get
        Set(Value As Double)
            mvarFlow = Value
        End Set
    End Property
#End Region
#Region "Constructor"
    ''' <summary>
    ''' Leaves every Double at 0 and PipeSize at Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub 'New
    ''' <summary>
    ''' Runs the parameterless constructor first, then assigns through the properties. For example,
    ''' New(10, 50, 30, 20, 4) gives Flow 10, InletPressure 50, OutletPressure 30,
    ''' DifferentialPressure 20 and CvKvs 4. The 20 is kept as given and is not checked against 50
    ''' minus 30.
    ''' </summary>
    Public Sub New(dblFlow As Double, dblInletPressure As Double, dblOutletPressure As Double, dblDeltaP As Double, dblCvKvs As Double)
        Me.New()
        Flow = dblFlow
        InletPressure = dblInletPressure
        OutletPressure = dblOutletPressure
        DifferentialPressure = dblDeltaP
        CvKvs = dblCvKvs
    End Sub 'New
#End Region
#Region "Methods"
#End Region
End Class
