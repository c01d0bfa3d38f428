''' <summary>
''' Holds a controller's points and finds them by PointID through a linear scan that returns the
''' first match or Nothing. LoadFromXml merges a Points element: points whose ID already exists are
''' reloaded in place, and new ones are created with the element's point class and text position.
''' Each point receives the point processed just before it in document order.
''' </summary>
Public Class DsUcPointList
    Inherits List(Of DsUcPoint)

    Public Function FindById(ByVal strPointID As String) As DsUcPoint
        For Each pt As DsUcPoint In Me
            If pt.PointID = strPointID Then Return pt
        Next
        Return Nothing
    End Function
    Public Sub LoadFromXml(ByVal xmlPoints As System.Xml.XmlElement, ByVal controller As DsUcController)
        Dim ptPrevious As DsUcPoint = Nothing
        Dim pcPointClass As DsUcPointClass = Xml.SwXml.GetAttributeEnum(Of DsUcPointClass)(xmlPoints, "PointClass", DsUcPointClass.Unknown)
        Dim ptxPosition As DsUcPointTextPosition = Xml.SwXml.GetAttributeEnum(Of DsUcPointTextPosition)(xmlPoints, "TextPosition", DsUcPointTextPosition.Center)
        For Each xmlPoint As System.Xml.XmlElement In Xml.SwXml.FindChildElementsByName(xmlPoints, "Point")
            Dim strPointID As String = Xml.SwXml.GetAttributeString(xmlPoint, "ID", "")
            Dim pt As DsUcPoint = FindById(strPointID)
            Dim ptCurrent As DsUcPoint = Nothing
            If pt Is Nothing Then
                ptCurrent = DsUcPoint.CreateFromXml(xmlPoint, pcPointClass, ptxPosition, controller, ptPrevious)
                Me.Add(ptCurrent)
            Else
                ptCurrent = pt
                ptCurrent.LoadFromXml(xmlPoint, ptPrevious)
            End If
            ptPrevious = ptCurrent
        Next
    End Sub

End Class
