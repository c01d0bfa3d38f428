' Holds the settings for a numeric up-down column: anchor, enabler opt-out, and the numeric range
' and starting value, all read as doubles from the column's XML element.
Imports Aldenor.Xml.SwXml

Public Class DsUcNumericUpDownControlProperties
    Inherits DsUcControlPropertiesBase

    Private mvarMinimum As Double
    Private mvarMaximum As Double
    Private mvarDefaultValue As Double

    Public Property Minimum As Double
        Set(value As Double)
            mvarMinimum = value
        End Set
        Get
            Return mvarMinimum
        End Get
    End Property

    Public Property Maximum As Double
        Set(value As Double)
            mvarMaximum = value
        End Set
        Get
            Return mvarMaximum
        End Get
    End Property

    Public Property DefaultValue As Double
        Set(value As Double)
            mvarDefaultValue = value
        End Set
        Get
            Return mvarDefaultValue
        End Get
    End Property

    Public Overrides Sub LoadFromXML(controlType As DsUcColumnControlTypes)
        Me.SetControlType = controlType
        Me.Anchor = GetAttributeEnum(Of System.Windows.Forms.AnchorStyles)(xmlColumnElement, "Anchor", System.Windows.Forms.AnchorStyles.None)
        DefeatEnabler = GetAttributeBoolean(xmlColumnElement, "DefeatEnabler", False)
        ' Minimum, Maximum and the "Default" attribute all fall back to 0, so an element without
        ' them gives a range from 0 to 0 that starts at 0.
        mvarMinimum = GetAttributeDouble(xmlColumnElement, "Minimum", 0)
        mvarMaximum = GetAttributeDouble(xmlColumnElement, "Maximum", 0)
        mvarDefaultValue = GetAttributeDouble(xmlColumnElement, "Default", 0)
    End Sub

End Class
