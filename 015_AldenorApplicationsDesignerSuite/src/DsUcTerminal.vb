''' <summary>
''' Marks a terminal as a standard terminal and adds shield, resistor, terminal point, active and
''' connection settings.
''' </summary>
Public Class DsUcTerminal
    Inherits DsUcTerminalBase
    Public HasShield As Boolean = False
    Public HasResistor As Boolean = False
    Public ResistorLabel As String = String.Empty
    Public TerminalPointID As String = String.Empty
    Public TerminalActive As Boolean = True
    Public CanConnectTo As String = String.Empty
    Public Sub New()
        IsTerminalStandard = True
    End Sub
End Class
