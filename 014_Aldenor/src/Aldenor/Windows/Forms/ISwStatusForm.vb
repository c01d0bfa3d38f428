' Describes a status form through seven read-write properties: title and message text, an integer
' minimum, maximum and current value, and cancel flags.
Namespace Aldenor.Windows.Forms

    Public Interface ISwStatusForm
        Property StatusTitle As String
        Property StatusMessage As String
        Property StatusMin As Integer
        Property StatusMax As Integer
        Property StatusValue As Integer
        Property StatusCancel As Boolean
        Property StatusCancelEnabled As Boolean
    End Interface

End Namespace
