' Presents a compound file through OpenMcdf as storages that can be listed and opened by name. The
' public constructor opens the file for reading as the root. OpenStorage wraps a child through the
' private constructor, which leaves mvarRoot unset, so Dispose on a child does nothing and only
' the root instance releases the file.
Imports System.IO

Namespace Aldenor.Email.MsgLib

    Public Structure StatStg
        Public Enum ElementType
            Storage = 1
            Stream = 2
        End Enum

        Public Name As String
        Public Type As ElementType
    End Structure

    ''' <summary>
    ''' A structured storage (compound file) or one of its sub-storages, read through OpenMcdf.
    ''' </summary>
    Public Class Storage
        Implements IDisposable

        Public Class StorageElementsCollection
            Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of StatStg)

            Friend Sub New(ByVal list As IList(Of StatStg))
                MyBase.New(list)
            End Sub
        End Class

        Private mvarRoot As OpenMcdf.RootStorage
        Private mvarStorage As OpenMcdf.Storage

        Public Sub New(ByVal strFileName As String)
            mvarRoot = OpenMcdf.RootStorage.OpenRead(strFileName)
            mvarStorage = mvarRoot
        End Sub

        Private Sub New(ByVal objStorage As OpenMcdf.Storage)
            mvarStorage = objStorage
        End Sub

        Public ReadOnly Property Elements() As StorageElementsCollection
            Get
                Dim objList As New List(Of StatStg)
                ' A new list is built on each read, so every access enumerates the storage again.
                For Each objEntry As OpenMcdf.EntryInfo In mvarStorage.EnumerateEntries()
                    Dim objStat As New StatStg
                    objStat.Name = objEntry.Name
                    ' Any entry that is not a storage is reported as a stream.
                    objStat.Type = If(objEntry.Type = OpenMcdf.EntryType.Storage, StatStg.ElementType.Storage, StatStg.ElementType.Stream)
                    objList.Add(objStat)
                Next
                Return New StorageElementsCollection(objList)
            End Get
        End Property

        Public Function OpenStorage(ByVal strName As String) As Storage
            Return New Storage(mvarStorage.OpenStorage(strName))
        End Function

        Public Function OpenStream(ByVal strName As String) As Stream
            Return mvarStorage.OpenStream(strName)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If mvarRoot IsNot Nothing Then mvarRoot.Dispose()
            ' Clearing the field makes a second Dispose do nothing.
            mvarRoot = Nothing
        End Sub
    End Class
End Namespace
