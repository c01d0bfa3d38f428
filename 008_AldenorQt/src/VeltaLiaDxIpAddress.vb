Imports Aldenor.Qt.Dx.Editors
''' <summary>
''' Keeps the address as a plain string. Only the editor differs from VeltaLiaDxString, and no
''' address format is checked here.
''' </summary>
Public Class VeltaLiaDxIpAddress : Inherits Dx.VeltaLiaDxString
#Region " New Functions"
    Public Sub New()
        MyBase.New(String.Empty)
    End Sub
    Public Sub New(ByVal initValue As String)
        MyBase.new(initValue)
    End Sub
#End Region

    Public Overrides Function GetEditor(ByVal boolReadOnly As Boolean) As VeltaLiaDxEditor
        Return New VeltaLiaDxIpAddressEditor(Me, boolReadOnly)
    End Function

    Public Overrides Function IsEmptyValue() As Boolean
        Return (Value = String.Empty)
    End Function
    Public Overrides Function EmptyValue() As Aldenor.Qt.Dx.VeltaLiaDxBase
        Return New VeltaLiaDxIpAddress(String.Empty)
    End Function
End Class
