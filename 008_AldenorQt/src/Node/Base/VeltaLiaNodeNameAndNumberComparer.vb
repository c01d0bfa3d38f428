' Orders nodes by their Name text, leaving the whole ordering rule to
' SwString.StrComparePrefixAndIndex.
Imports Aldenor.Types

Namespace Node.Base
    Public Class VeltaLiaNodeNameAndNumberComparer(Of T As VeltaLiaNode)
        Implements IComparer(Of T)

#Region " IComparer Methods "
        Public Function Compare(ByVal x As T, ByVal y As T) As Integer Implements IComparer(Of T).Compare
            Return SwString.StrComparePrefixAndIndex(x.Name.Value, y.Name.Value)
        End Function
#End Region

    End Class
End Namespace
