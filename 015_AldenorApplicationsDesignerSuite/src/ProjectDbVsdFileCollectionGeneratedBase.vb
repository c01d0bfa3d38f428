' Wraps a Microsoft.VisualBasic.Collection of ProjectDbVsdFile objects, with typed add, remove and
' lookup by 1-based index or by string key. Failures come back as an error string, False or
' Nothing instead of exceptions. Enumeration passes straight through to the inner collection in
' its stored order.
#If DSVersion >= 70 Then
Public Class ProjectDbVsdFileCollectionGeneratedBase
    Implements System.Collections.IEnumerable

    Private mcoll As Microsoft.VisualBasic.Collection

    Public Sub New()
        MyBase.New()

        mcoll = New Microsoft.VisualBasic.Collection
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mcoll.Count
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string on success, a fixed message for Nothing, or the inner collection's
    ''' exception message.
    ''' </summary>
    Public Function Add(ByVal objItem As ProjectDbVsdFile) As String
        Dim strError As String = String.Empty
        If objItem Is Nothing Then
            strError = "Item cannot be null"
            Return strError
        End If

        Try
            mcoll.Add(objItem)
        Catch e As Exception
            strError = e.Message
        End Try

        Return strError
    End Function

    ''' <summary>
    ''' VB Collection keys ignore case, so "A" and "a" collide. A duplicate key is reported through
    ''' the returned message, and the item is not added.
    ''' </summary>
    Public Function Add(ByVal objItem As ProjectDbVsdFile, ByVal strKey As String) As String
        Dim strError As String = String.Empty
        If objItem Is Nothing Then
            strError = "Item cannot be null"
            Return strError
        End If

        Try
            mcoll.Add(objItem, strKey)
        Catch e As Exception
            strError = e.Message
        End Try

        Return strError
    End Function

    ''' <summary>
    ''' Matches by reference and removes only the first occurrence. Returns False when the object is
    ''' not present.
    ''' </summary>
    Public Function Remove(ByVal objItem As ProjectDbVsdFile) As Boolean
        Dim intCount As Integer
        Dim intIndex As Integer

        intCount = mcoll.Count
        For intIndex = 1 To intCount
            If CType(mcoll.Item(intIndex), ProjectDbVsdFile) Is objItem Then
                mcoll.Remove(intIndex)
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' A missing key makes the inner Remove throw, and that exception is turned into False.
    ''' </summary>
    Public Function Remove(ByVal strKey As String) As Boolean
        Try
            mcoll.Remove(strKey)
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As ProjectDbVsdFile
        Get
            ' With three items, indexes 1 to 3 return items, while 0 or 4 return Nothing.
            If intIndex <= 0 Or intIndex > mcoll.Count Then
                Return Nothing
            Else
                Return mcoll.Item(intIndex)
            End If
        End Get
    End Property


    Default Public ReadOnly Property Item(ByVal strKey As String) As ProjectDbVsdFile
        Get
            Try
                Return mcoll.Item(strKey)
            Catch e As Exception
                Return Nothing
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Yields items typed as Object, so For Each loops over this collection must cast to
    ''' ProjectDbVsdFile.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator _
                    Implements System.Collections.IEnumerable.GetEnumerator
        Return mcoll.GetEnumerator
    End Function

End Class
#End If
