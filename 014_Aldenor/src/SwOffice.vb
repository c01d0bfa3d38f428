' Releases COM references: the collection overload skips Nothing entries and passes each item to
' the single-object overload, which calls Marshal.ReleaseComObject, ignores any failure and then
' runs GC.Collect, once per item.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Public Class SwOffice

    Public Shared Sub ReleaseComObjects(ByVal comObjects As IEnumerable(Of Object))
        If comObjects Is Nothing Then Exit Sub
        For Each comObject As Object In comObjects
            If comObject Is Nothing Then Continue For
            ReleaseComObjects(comObject)
        Next
    End Sub

    Public Shared Sub ReleaseComObjects(ByVal comObject As Object)
        Try
            Try
                Marshal.ReleaseComObject(comObject)
                comObject = Nothing
            Catch ex As Exception
                comObject = Nothing
            End Try
        Finally
            'Einen Speicherfreigabe-Vorgang durchführen
            GC.Collect()
        End Try
    End Sub

End Class
