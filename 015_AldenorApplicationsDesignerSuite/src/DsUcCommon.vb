''' <summary>
''' Marks a terminal as a common terminal and tracks halfway and in-use flags.
''' </summary>
Public Class DsUcCommon
    Inherits DsUcTerminalBase
    Public IsHalfWay As Boolean = False
    Public InUse As Boolean
    Public Sub New()
        IsTerminalCommon = True
    End Sub
End Class
