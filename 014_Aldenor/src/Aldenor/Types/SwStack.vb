Namespace Aldenor.Types

    ''' <summary>
    ''' A stack whose Pop and Peek give Nothing when it is empty, instead of throwing.
    ''' </summary>
    Public Class SwStack(Of T)
        Inherits Stack(Of T)

        Public Shadows Function Pop() As T
            If Count = 0 Then Return Nothing
            Return MyBase.Pop()
        End Function

        Public Shadows Function Peek() As T
            If Count = 0 Then Return Nothing
            Return MyBase.Peek()
        End Function

    End Class

    Public Class SwQueue(Of T)
        Inherits Queue(Of T)
    End Class

End Namespace
