''' <summary>
''' Column or section control settings read from XML: type, ID, text, layout, column span and
''' DefeatEnabler, filled by LoadFromXML.
''' </summary>
Public Interface IDsUcControlProperties

    Property ID As String
    Property xmlColumnElement As System.Xml.XmlElement
    ReadOnly Property ControlType As DsUcColumnControlTypes
    Property ColumnSpan As Integer
    Property Text As String
    Property Anchor As System.Windows.Forms.AnchorStyles
    Property Width As Integer
    Property DefeatEnabler As Boolean

    Sub LoadFromXML(ByVal ControlType As DsUcColumnControlTypes)

End Interface
