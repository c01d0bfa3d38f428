''' <summary>
''' Pneumatic variant whose loading and drawing come entirely from DsUcPointTwoTerminalLeftRight.
''' </summary>
Public Class DsUcPointTwoTerminalPneumaticLeftRight
    Inherits DsUcPointTwoTerminalLeftRight

    Public Overrides Overloads Sub LoadFromXml(ByVal xmlPoint As System.Xml.XmlElement, ByVal ptPrevious As DsUcPoint)
        MyBase.LoadFromXml(xmlPoint, ptPrevious)
    End Sub
End Class
