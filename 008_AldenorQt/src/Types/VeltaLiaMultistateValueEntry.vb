Namespace Types
    ''' <summary>
    ''' One state of a multistate point: its number and the text shown for it.
    ''' </summary>
    Public Class VeltaLiaMultistateValueEntry
        Public IntegerValue As Integer
        Public DisplayValue As String = String.Empty

        Public Sub New()
        End Sub

        Public Sub New(ByVal intValue As Integer, ByVal strDisplayValue As String)
            Me.IntegerValue = intValue
            Me.DisplayValue = strDisplayValue
        End Sub
    End Class
End Namespace
