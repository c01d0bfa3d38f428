' Declares an empty class with no members or behaviour.
Namespace Aldenor.Office
    Public Class SwInternetExplorer

    End Class
End Namespace
