' Holds the settings for a checkbox column, read from the column's XML element: anchor, caption
' text, enabler opt-out and initial checked state. Each one falls back to a default when its
' attribute is absent.
Imports Aldenor.Xml.SwXml

Public Class DsUcCheckedControlProperties
    Inherits DsUcControlPropertiesBase

    Private mvarChecked As Boolean

    Public Property Checked As Boolean
        Set(value As Boolean)
            mvarChecked = value
        End Set
        Get
            Return mvarChecked
        End Get
    End Property

    Public Overrides Sub LoadFromXML(controlType As DsUcColumnControlTypes)
        Me.SetControlType = controlType
        Me.Anchor = GetAttributeEnum(Of System.Windows.Forms.AnchorStyles)(xmlColumnElement, "Anchor", System.Windows.Forms.AnchorStyles.None)
        Me.Text = GetAttributeString(xmlColumnElement, "Text", "")
        DefeatEnabler = GetAttributeBoolean(xmlColumnElement, "DefeatEnabler", False)
        mvarChecked = GetAttributeBoolean(xmlColumnElement, "Checked", False)
    End Sub

End Class
