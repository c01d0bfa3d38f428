''' <summary>
''' Holds a control's terminals and loads them from a Terminals XML element. Each Terminal child
''' either updates the object already in the controller's Terminals list with that ID or becomes a
''' new common or standard terminal. That terminal then places itself through
''' DsUcTerminalBase.LoadFromXml. The fields Side, Top and Left act as the cursor passed ByRef to
''' every call, so placement carries on from one terminal to the next.
''' </summary>
Public Class DsUcTerminalList
    Inherits Generic.List(Of DsUcTerminalBase)
    ''' <summary>
    ''' These are fields, not locals, so the cursor starts at Unknown, 0, 0 and keeps its position
    ''' between LoadFromXml calls on the same list.
    ''' </summary>
    Private Side As DsUcTerminalSide
    Private Top As Double
    Private Left As Double
    Private Rotate90 As Boolean
    Public Function FindTerminalByID(ByVal strFindTerminalID As String) As DsUcTerminalBase
        For Each TerminalItem As DsUcTerminalBase In Me
            ' Returns the first match in list order, or Nothing when none matches.
            If TerminalItem.TerminalID = strFindTerminalID Then Return TerminalItem
        Next
        Return Nothing
    End Function
    Public Function FindTerminalByType(ByVal intTerminalType As DsUcTerminalType) As DsUcTerminalBase
        For Each TerminalItem As DsUcTerminalBase In Me
            If TerminalItem.TerminalType = intTerminalType Then Return TerminalItem
        Next
        Return Nothing
    End Function
    Public Function FindTerminalsByType(ByVal intTerminalType As DsUcTerminalType) As DsUcTerminalList
        ' The new list holds the same terminal objects, so changes made through it affect these
        ' terminals.
        Dim FoundTerminals As New DsUcTerminalList()
        For Each TerminalItem As DsUcTerminalBase In Me
            If TerminalItem.TerminalType = intTerminalType Then FoundTerminals.Add(TerminalItem)
        Next
        Return FoundTerminals
    End Function
    Public Overloads Sub LoadFromXml(ByVal xmlTerminals As System.Xml.XmlElement, _
                                     ByVal controller As DsUcController)
        ' This list-level flag is only the default when a terminal has no ShowTerminalMarking
        ' attribute.
        Dim ShowTerminalMarkings As Boolean = Xml.SwXml.GetAttributeBoolean(xmlTerminals, "ShowTerminalMarkings", False)
        ' Generate a list of terminals from the xml and sort them by side...
        For Each XmlElem As System.Xml.XmlElement In Xml.SwXml.FindChildElementsByName(xmlTerminals, "Terminal")
            ' Get the terminal type to verify whether this is a common or a non-common...
            Dim intTerminalType As DsUcTerminalType = Xml.SwXml.GetAttributeEnum(XmlElem, "Type", DsUcTerminalType.Standard)
            Dim strTerminalID As String = Xml.SwXml.GetAttributeString(XmlElem, "ID", "")
            ' The lookup is in the controller's list, not Me, so reloading updates existing
            ' terminal objects in place. The terminal is only added when the lookup finds nothing.
            Dim FoundTerminal As DsUcTerminalBase = controller.Terminals.FindTerminalByID(strTerminalID)
            Dim Terminal As DsUcTerminalBase
            If FoundTerminal Is Nothing Then
                ' Any type other than Common, including a missing Type, becomes a standard
                ' terminal.
                Select Case intTerminalType
                    Case DsUcTerminalType.Common : Terminal = New DsUcCommon()
                    Case Else : Terminal = New DsUcTerminal()
                End Select
            Else
                Terminal = FoundTerminal
            End If
            Terminal.TerminalType = intTerminalType
            ' These must be set before the per-terminal load, which reads its attributes from
            ' XmlTerminal.
            Terminal.XmlTerminal = XmlElem
            Terminal.TerminalID = strTerminalID
            ' Passing the cursor fields ByRef lets the next Terminal element continue from where
            ' this one was placed.
            Terminal.LoadFromXml(Side, Top, Left, controller.TerminalHeight, controller.TerminalWidth, controller.Height, controller.Width, ShowTerminalMarkings)
            If FoundTerminal Is Nothing Then Me.Add(Terminal)
        Next
    End Sub
End Class
