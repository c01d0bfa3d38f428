''' <summary>
''' Two-terminal point that adds a TerminalB ID from XML. SharesTerminalWith is true when any A or B
''' ID of this point equals any A or B ID of the other.
''' </summary>
Public Class DsUcPointTwoTerminalOld
    Inherits DsUcPoint

    Public Overrides Sub LoadFromXml(ByVal xmlPoint As System.Xml.XmlElement, ByVal ptPrevious As DsUcPoint)
        MyBase.LoadFromXml(xmlPoint, ptPrevious)

        TerminalBID = Aldenor.Xml.SwXml.GetAttributeString(xmlPoint, "TerminalB", "")
    End Sub
    Public Function SharesTerminalWith(ByVal ptOther As DsUcPointTwoTerminalOld) As Boolean
        Return TerminalAID = ptOther.TerminalAID OrElse _
            TerminalAID = ptOther.TerminalBID OrElse _
            TerminalBID = ptOther.TerminalAID OrElse _
            TerminalBID = ptOther.TerminalBID
    End Function
End Class
