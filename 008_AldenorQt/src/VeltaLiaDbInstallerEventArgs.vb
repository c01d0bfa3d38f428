''' <summary>
''' Carries one status text for installer progress events.
''' </summary>
Public Class VeltaLiaDbInstallerEventArgs
    Public Status As String
    Public Sub New(ByVal strStatus As String)
        Me.Status = strStatus
    End Sub
End Class
