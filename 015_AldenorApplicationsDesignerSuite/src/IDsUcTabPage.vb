''' <summary>
''' Tab page contract: assign xmlTabPage, then call LoadFromXml to read it.
''' </summary>
Public Interface IDsUcTabPage
    Property strTabName As String
    Property enmTabPageType As DsUcTabPageType
    Property xmlTabPage As System.Xml.XmlElement
    Sub LoadFromXml()
End Interface
