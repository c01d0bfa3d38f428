' Orders pages by their page-number text. Each page number is split into an integer and a suffix,
' the integers decide the order, and only equal integers fall back to comparing the suffixes. The
' page collection subclass adds nothing to its generated base.
Imports System.Collections
Imports sw = Aldenor

Public Class ProjectDbVsdFilePageNumberComparer
    Implements System.Collections.IComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim intPageNumber1, intPageNumber2 As Integer
        Dim strPageAlpha1 As String = CType(x, ProjectDbVsdPage).PageNumber
        Dim strPageAlpha2 As String = CType(y, ProjectDbVsdPage).PageNumber
        Dim strSuffix1 As String = String.Empty
        Dim strSuffix2 As String = String.Empty
        sw.Types.SwString.StrParseNumberAndSuffix(strPageAlpha1, intPageNumber1, strSuffix1)
        sw.Types.SwString.StrParseNumberAndSuffix(strPageAlpha2, intPageNumber2, strSuffix2)
        ' When both integers are 3, the suffixes " a" and "b" are compared as "a" and "b" after
        ' trimming.
        If intPageNumber1 = intPageNumber2 Then
            Return String.Compare(strSuffix1.Trim, strSuffix2.Trim)
        Else
            Return sw.Types.SwInteger.CompareGood(intPageNumber1, intPageNumber2)
        End If
    End Function
End Class

Public Class ProjectDbVsdPageCollection
    Inherits ProjectDbVsdPageCollectionGeneratedBase

End Class
