''' <summary>
''' Holds the sizing inputs and results for a damper actuator as plain values that callers set and
''' read back. Each value has a paired fixed text label, such as "CFM" or "Torque", exposed through
''' a matching Name property. Nothing is computed here, and no setter checks range or consistency.
''' An unset Double or Quantity reads as 0 and an unset String reads as Nothing. Every label is a
''' string constant kept beside its value, and only the damper area label can be changed after
''' construction.
''' </summary>
Public Class DamperActuatorParameters
#Region "Variables"
    Private mvarAirFlowCFM As Double
    ''' <summary>
    ''' Each label field is set once when the instance is created, so every instance starts with the
    ''' same text. Of these, only mvarDamperAreaName has a setter that can change it later.
    ''' </summary>
    Private mvarAirFlowCFMName As String = "CFM"
    Private mvarAirFlowFPM As Double
    Private mvarAirFlowFPMName As String = "FPM"
    ''' <summary>
    ''' No code here derives this from the damper dimensions or airflow. It holds whatever a caller
    ''' stores, and 0 if nothing was stored.
    ''' </summary>
    Private mvarCalculatedRequiredTorque As Double
    Private mvarCalculatedRequiredTorqueName As String = "Torque"
    ''' <summary>
    ''' Kept separately from width, height and diameter. Changing a dimension does not update the
    ''' area, so the stored area can disagree with the dimensions unless the caller sets both.
    ''' </summary>
    Private mvarDamperArea As Double
    ''' <summary>
    ''' The label text differs from the property name, so code that looks values up by label must
    ''' use "ActuatorDamperArea", not "DamperArea".
    ''' </summary>
    Private mvarDamperAreaName As String = "ActuatorDamperArea"
    ''' <summary>
    ''' String values stay Nothing until set, unlike the Double fields, which read as 0.
    ''' </summary>
    Private mvarDamperBladeType As String
    Private mvarDamperBladeTypeName As String = "BladeType"
    Private mvarDamperDiameter As Double
    Private mvarDamperDiameterName As String = "Diameter"
    Private mvarDamperHeight As Double
    Private mvarDamperHeightName As String = "Height"
    Private mvarDamperType As String
    ''' <summary>
    ''' Like the area label, this label carries an "Actuator" prefix instead of matching its
    ''' property name.
    ''' </summary>
    Private mvarDamperTypeName As String = "ActuatorDamperPreselect"
    Private mvarDamperWidth As Double
    Private mvarDamperWidthName As String = "Width"
    ''' <summary>
    ''' Stored independently of CalculatedRequiredTorque. This class never compares the rating with
    ''' the required torque.
    ''' </summary>
    Private mvarManufacturersTorqueRating As Double
    Private mvarManufacturersTorqueRatingName As String = "MfrTorqueRating"
    ''' <summary>
    ''' The only integer value in the class. It defaults to 0, and its setter accepts negative
    ''' numbers because nothing checks them.
    ''' </summary>
    Private mvarQuantity As Int32
    Private mvarQuantityName As String = "Qty"
#End Region
#Region "Parameters"
    Public Property AirFlowCFM() As Double
        Get
            Return mvarAirFlowCFM
        End Get
        Set(Value As Double)
            mvarAirFlowCFM = Value
        End Set
    End Property
    Public ReadOnly Property AirFlowCFMName() As String
        Get
            Return mvarAirFlowCFMName
        End Get
    End Property
    Public Property AirFlowFPM() As Double
        Get
            Return mvarAirFlowFPM
        End Get
        Set(Value As Double)
            mvarAirFlowFPM = Value
        End Set
    End Property
    Public ReadOnly Property AirFlowFPMName() As String
        Get
            Return mvarAirFlowFPMName
        End Get
    End Property
    Public Property CalculatedRequiredTorque() As Double
        Get
            Return mvarCalculatedRequiredTorque
        End Get
        Set(Value As Double)
            mvarCalculatedRequiredTorque = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the "Torque" label held in mvarCalculatedRequiredTorqueName. Callers reach it under
    ''' this property name.
    ''' </summary>
    Public ReadOnly Property CalculatedRequireTorqueName() As String
        Get
            Return mvarCalculatedRequiredTorqueName
        End Get
    End Property
    Public Property DamperArea() As Double
        Get
            Return mvarDamperArea
        End Get
        Set(Value As Double)
            mvarDamperArea = Value
        End Set
    End Property
    ''' <summary>
    ''' The only label property with a setter. Each instance can replace its label, including with
    ''' Nothing, and that changes what DamperAreaName returns from then on.
    ''' </summary>
    Public Property DamperAreaName() As String
        Get
            Return mvarDamperAreaName
        End Get
        Set(Value As String)
            mvarDamperAreaName = Value
        End Set
    End Property
    Public Property DamperBladeType() As String
        Get
            Return mvarDamperBladeType
        End Get
        Set(Value As String)
            mvarDamperBladeType = Value
        End Set
    End Property
    Public ReadOnly Property DamperBladeTypeName() As String
        Get
            Return mvarDamperBladeTypeName
        End Get
    End Property
    Public Property DamperDiameter() As Double
        Get
            Return mvarDamperDiameter
        End Get
        Set(Value As Double)
            mvarDamperDiameter = Value
        End Set
    End Property
    Public ReadOnly Property DamperDiameterName() As String
        Get
            Return mvarDamperDiameterName
        End Get
    End Property
    Public Property DamperHeight() As Double
        Get
            Return mvarDamperHeight
        End Get
        Set(Value As Double)
            mvarDamperHeight = Value
        End Set
    End Property
    Public ReadOnly Property DamperHeightName() As String
        Get
            Return mvarDamperHeightName
        End Get
    End Property
    Public Property DamperType() As String
        Get
            Return mvarDamperType
        End Get
        Set(Value As String)
            mvarDamperType = Value
        End Set
    End Property
    Public ReadOnly Property DamperTypeName() As String
        Get
            Return mvarDamperTypeName
        End Get
    End Property

    Public Property DamperWidth() As Double
        Get
            Return mvarDamperWidth
        End Get
        Set(Value As Double)
            mvarDamperWidth = Value
        End Set
    End Property
    Public ReadOnly Property DamperWidthName() As String
        Get
            Return mvarDamperWidthName
        End Get
    End Property
    Public Property ManufacturersTorqueRating() As Double
        Get
            Return mvarManufacturersTorqueRating
        End Get
        Set(Value As Double)
            mvarManufacturersTorqueRating = Value
        End Set
    End Property
    Public ReadOnly Property ManufacturersTorqueRatingName() As String
        Get
            Return mvarManufacturersTorqueRatingName
        End Get
    End Property
    Public Property Quantity() As Int32
        Get
            Return mvarQuantity
        End Get
        Set(Value As Int32)
            mvarQuantity = Value
        End Set
    End Property
    Public ReadOnly Property QuantityName() As String
        Get
            Return mvarQuantityName
        End Get
    End Property

#End Region
End Class
