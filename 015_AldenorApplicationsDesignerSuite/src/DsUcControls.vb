''' <summary>
''' Builds the settings object for one tab page column from its XML element. The "ControlType"
''' attribute, defaulting to Unknown, picks the class: checkbox, numeric up-down and radio buttons
''' each get their own, both combobox kinds share the list class and both textbox kinds share the
''' text class. Unknown returns Nothing. Otherwise the element, ID, "Span" and "Width" (both
''' defaulting to 0) are assigned before LoadFromXML runs, because each subclass reads its remaining
''' attributes from that element.
''' </summary>
Public Class DsUcControls
    Public Shared Function GetColumnControl(xmlTabPageColumn As System.Xml.XmlElement) As IDsUcControlProperties
        Dim ControlType As DsUcColumnControlTypes = Aldenor.Xml.SwXml.GetAttributeEnum(Of DsUcColumnControlTypes)(xmlTabPageColumn, "ControlType", DsUcColumnControlTypes.Unknown)
        Dim oRtn As IDsUcControlProperties = Nothing
        Select Case ControlType
            Case DsUcColumnControlTypes.CheckBox
                oRtn = New DsUcCheckedControlProperties
            Case DsUcColumnControlTypes.NumericUpDown
                oRtn = New DsUcNumericUpDownControlProperties
            Case DsUcColumnControlTypes.RadioButtons
                oRtn = New DsUcRadioButtonsControlProperties
            Case DsUcColumnControlTypes.NameValueCombobox, DsUcColumnControlTypes.ValueCombobox
                oRtn = New DsUcColumnListControlProperties
            Case DsUcColumnControlTypes.NameValueTextbox, DsUcColumnControlTypes.ValueTextbox
                oRtn = New TextControlProperties
            Case DsUcColumnControlTypes.Unknown
                Return Nothing
        End Select
        With oRtn
            .xmlColumnElement = xmlTabPageColumn
            .ID = Aldenor.Xml.SwXml.GetAttributeString(xmlTabPageColumn, "ID", "")
            .ColumnSpan = Aldenor.Xml.SwXml.GetAttributeInteger(xmlTabPageColumn, "Span", 0)
            .Width = Aldenor.Xml.SwXml.GetAttributeInteger(xmlTabPageColumn, "Width", 0)
            .LoadFromXML(ControlType)
        End With
        Return oRtn
    End Function
End Class
