Imports System.Collections
Imports System.Runtime.InteropServices

''' -----------------------------------------------------------------------------
''' Project	 : Aldenor.Applications.DesignerSuite
''' Class	 : DsVsdDeviceCollectionGeneratedBase
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' This is a COM collection class that is used to manage one to many 
''' relationships between objects.  
''' </summary>
''' -----------------------------------------------------------------------------
Public Class DsVsdDeviceCollectionGeneratedBase
    Implements IEnumerable

    '---------------------------------------------------------------------------
    ' Member variables
    '---------------------------------------------------------------------------
    Dim mcoll As Collection
    ''' <summary>
    ''' Wraps a 1-based VB Collection. String keys are matched without regard to case.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mcoll = New Collection
    End Sub
    '---------------------------------------------------------------------------


    '--------------------------------------------------------------------------
    '--- Counts the number of items in the collection.
    Public Overridable ReadOnly Property Count() As Integer
        Get
            Count = mcoll.Count
        End Get
    End Property

    '--- Adds the object to the collection.
    Public Overridable Function Add(ByVal objItem As DsVsdDevice) As String
        Dim strReturn As String = String.Empty
        ' For a null item, this message is returned and Nothing is still added to the collection.
        If objItem Is Nothing Then strReturn = "Item cannot be null"
        Try
            mcoll.Add(objItem)
        Catch ex As Exception
            strReturn = ex.Message
        End Try
        Return strReturn
    End Function

    '--- Adds the object to the collection with a unique key.
    Public Overridable Function Add(ByVal objItem As DsVsdDevice, ByVal strKey As String) As String
        Dim strReturn As String = String.Empty
        If objItem Is Nothing Then strReturn = "Item cannot be null"
        Try
            ' A duplicate key raises inside Collection.Add, and that exception's message is
            ' returned. An empty string means the item was added.
            mcoll.Add(objItem, strKey)
        Catch ex As Exception
            strReturn = ex.Message
        End Try
        Return strReturn
    End Function

    '--- Removes the object from the collection.
    Public Overridable Function Remove(ByVal objItem As DsVsdDevice) As Boolean
        Dim intLoop As Integer
        ' Matches by reference, not by value. Returns False when no match is found.
        For intLoop = 1 To mcoll.Count
            If CType(mcoll(intLoop), DsVsdDevice) Is objItem Then
                mcoll.Remove(intLoop)
                Return True
            End If
        Next
    End Function

    '--- Removes the item based on it's index or key.
    Public Overridable Function Remove(ByVal strKey As String) As Boolean
        Try
            ' A String argument removes by key only, never by index. A missing key returns False.
            mcoll.Remove(strKey)
            Remove = True
        Catch
            Remove = False
        End Try
    End Function

    '--- Provides Read Only access either by index or key.
    Default Public Overridable ReadOnly Property Item(ByVal intIndex As Integer) As DsVsdDevice
        Get
            ' Valid indexes run from 1 to Count. Anything else returns Nothing instead of raising.
            If intIndex <= 0 Or intIndex > mcoll.Count Then
                Item = Nothing
            Else
                Item = CType(mcoll(intIndex), DsVsdDevice)
            End If
        End Get
    End Property
    Default Public Overridable ReadOnly Property Item(ByVal strKey As String) As DsVsdDevice
        Get
            Try
                Dim objItem As DsVsdDevice
                ' A missing key returns Nothing instead of raising.
                objItem = CType(mcoll(strKey), DsVsdDevice)
                Item = objItem
            Catch
                Item = Nothing
            End Try
        End Get
    End Property

    '--- Returns the enumerator for the collection.
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements IEnumerable.GetEnumerator
        GetEnumerator = mcoll.GetEnumerator
    End Function

End Class
