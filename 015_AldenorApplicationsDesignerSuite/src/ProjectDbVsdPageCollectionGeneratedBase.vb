' Wraps a one-based Visual Basic Collection of pages so that additions report failure as returned
' text instead of exceptions, and removals and lookups report a missing item as False or Nothing.
' Items may be added with or without a string key. The key overloads of Remove and Item only find
' keyed items, while the object overload of Remove scans by reference. Enumeration yields the
' items in the order they were added.
Imports System.Collections

Public Class ProjectDbVsdPageCollectionGeneratedBase
    Implements IEnumerable

    Private mcoll As Collection

    Public Sub New()
        mcoll = New Collection
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Count = mcoll.Count
        End Get
    End Property

#Region " Add "

    ''' <summary>
    ''' Returns an empty string on success and the reason otherwise; nothing is thrown, so callers
    ''' must check the text.
    ''' </summary>
    Overloads Function Add(ByVal objItem As ProjectDbVsdPage) As String
        Add = String.Empty
        If objItem Is Nothing Then
            Add = "Item cannot be null"
            Exit Function
        End If
        Try
            mcoll.Add(objItem)
        Catch ex As Exception
            Add = ex.Message
        End Try
    End Function

    Overloads Function Add(ByVal objItem As ProjectDbVsdPage, ByVal strKey As String) As String
        Add = String.Empty
        If objItem Is Nothing Then
            Add = "Item cannot be null"
            Exit Function
        End If
        Try
            ' A key already in use makes Collection.Add throw, so a duplicate is rejected and its
            ' message is returned.
            mcoll.Add(objItem, strKey)
        Catch ex As Exception
            Add = ex.Message
        End Try
    End Function

#End Region

#Region " Remove "

    ''' <summary>
    ''' Scans linearly and compares by reference, not by value; only the first matching entry is
    ''' removed.
    ''' </summary>
    Overloads Function Remove(ByVal objItem As ProjectDbVsdPage) As Boolean
        Dim i As Integer
        For i = 1 To mcoll.Count
            If CType(mcoll.Item(i), ProjectDbVsdPage) Is objItem Then
                mcoll.Remove(i)
                Return True
            End If
        Next
        Return False
    End Function

    Overloads Function Remove(ByVal strKey As String) As Boolean
        Try
            ' A missing key makes Collection.Remove throw, and that is turned into False.
            mcoll.Remove(strKey)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region " Item "

    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As ProjectDbVsdPage
        Get
            ' Valid indexes run from 1 to Count, so 0 or Count+1 gives Nothing instead of an
            ' exception.
            If (intIndex <= 0) Or (intIndex > mcoll.Count) Then Return Nothing
            Return CType(mcoll.Item(intIndex), ProjectDbVsdPage)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal strKey As String) As ProjectDbVsdPage
        Get
            Try
                Return CType(mcoll.Item(strKey), ProjectDbVsdPage)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

#End Region

    Function GetEnumerator() As IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mcoll.GetEnumerator
    End Function

End Class
