' Holds the settings shared by both textbox column kinds: anchor, caption text and enabler
' opt-out, each read from the column's XML element with a default when absent.
Imports Aldenor.Xml.SwXml

Public Class TextControlProperties
    Inherits DsUcControlPropertiesBase

    Public Overrides Sub LoadFromXML(controlType As DsUcColumnControlTypes)
        Me.Anchor = GetAttributeEnum(Of System.Windows.Forms.AnchorStyles)(xmlColumnElement, "Anchor", System.Windows.Forms.AnchorStyles.None)
        Me.SetControlType = controlType
        Me.Text = GetAttributeString(xmlColumnElement, "Text", "")
        DefeatEnabler = GetAttributeBoolean(xmlColumnElement, "DefeatEnabler", False)
    End Sub

End Class
