''' <summary>
''' Stores ProjectDbVsdSystem items in a one-based Visual Basic Collection, with optional string
''' keys, and reports failures as return values rather than exceptions. Add returns an error
''' message, Remove returns a success flag, and the indexers return Nothing when an index or key
''' does not resolve. Enumeration passes straight to the inner collection, so For Each visits items
''' in insertion order.
''' </summary>
Public Class ProjectDbVsdSystemCollectionGeneratedBase
    Implements System.Collections.IEnumerable


    Private mcoll As Collection

    Public Sub New()
        mcoll = New Collection
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mcoll.Count
        End Get
    End Property


    ''' <summary>
    ''' An empty string means success, and a non-empty result carries the exception message from the
    ''' inner Add.
    ''' </summary>
    Public Function Add(ByVal objItem As ProjectDbVsdSystem) As String

        ' Return error string (Null for success)
        Dim strError As String = String.Empty

        ' Validate object data
        If objItem Is Nothing Then Return "Item cannot be null"

        Try
            mcoll.Add(objItem)
        Catch exc As System.Exception
            ' Add failure (duplicate key?)
            strError = exc.Message
        End Try

        Return strError

    End Function

    Public Function Add(ByVal objItem As ProjectDbVsdSystem, ByVal strKey As String) As String

        ' Return error string (Null for success)
        Dim strError As String = String.Empty

        If objItem Is Nothing Then Return "Item cannot be null"

        Try
            ' Collection.Add throws if the key is already present, so the message is returned and
            ' the item is not added.
            mcoll.Add(objItem, strKey)
        Catch exc As System.Exception
            ' Add failed (duplicate key?)
            strError = exc.Message
        End Try

        Return strError

    End Function


    Public Function Remove(ByVal objItem As ProjectDbVsdSystem) As Boolean

        ' Compares by reference, so an equal but distinct object is not removed, and only the
        ' first match is taken out.
        For intIndex As Integer = 1 To mcoll.Count
            If CType(mcoll(intIndex), ProjectDbVsdSystem) Is objItem Then
                mcoll.Remove(intIndex)
                Return True
            End If
        Next intIndex
        Return False

    End Function

    Public Function Remove(ByVal strKey As String) As Boolean

        Try
            mcoll.Remove(strKey)
            Return True
        Catch exc As System.Exception
            Return False
        End Try

    End Function

    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As ProjectDbVsdSystem
        Get
            ' Collection indexes run from 1 to Count, so an index of 0 or above Count yields
            ' Nothing instead of an exception.
            If intIndex <= 0 Or intIndex > mcoll.Count Then Return Nothing
            Return CType(mcoll.Item(intIndex), ProjectDbVsdSystem)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal strKey As String) As ProjectDbVsdSystem
        Get
            Try
                Return CType(mcoll(strKey), ProjectDbVsdSystem)
            Catch exc As System.Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mcoll.GetEnumerator
    End Function


End Class
