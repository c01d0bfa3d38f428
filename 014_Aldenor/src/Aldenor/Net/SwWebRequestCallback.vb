' Declares a callback type that receives a count of bytes read and returns a Boolean.
Namespace Aldenor.Net

    Public Delegate Function SwWebRequestCallback(ByVal intBytesRead As Integer) As Boolean

End Namespace
