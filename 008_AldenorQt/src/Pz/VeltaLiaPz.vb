Namespace Pz
Public Class VeltaLiaPz

End Class
End Namespace
