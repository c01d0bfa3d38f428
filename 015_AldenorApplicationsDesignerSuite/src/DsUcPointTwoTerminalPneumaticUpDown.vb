' Pneumatic two-terminal up/down point whose loading only defers to the base class.
Imports System.Xml

Public Class DsUcPointTwoTerminalPneumaticUpDown
  Inherits DsUcPointTwoTerminalUpDown


  Public Overrides Sub LoadFromXml(ByVal xmlPoint As XmlElement, ByVal ptPrevious As DsUcPoint)
    MyBase.LoadFromXml(xmlPoint, ptPrevious)

  End Sub


End Class
