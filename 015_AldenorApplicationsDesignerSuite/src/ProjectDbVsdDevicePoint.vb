' Adds no members to its generated base and is compiled only when DSVersion is at least 70.
#If DSVersion >= 70 Then
Public Class ProjectDbVsdDevicePoint
    Inherits ProjectDbVsdDevicePointGeneratedBase

End Class
#End If
