Imports Aldenor.Types

Public Class ProjectDbVsdSystemCollection
    Inherits ProjectDbVsdSystemCollectionGeneratedBase

    ' Locates a VsdSystem object by it's System and SubSystem
    ' (Inefficient, but all methods based on the collection will be too)
    ' ......................................................................
    Public Overridable Function FindBySystemAndSubSystem(ByVal strSystem As String, ByVal strSubSystem As String) As ProjectDbVsdSystem

        ' Returns before strSystem is touched, so an empty collection never fails.
        If Me.Count = 0 Then Return Nothing

        ' All searches are made case insensitive
        strSystem = strSystem.ToLower
        ' Only strSubSystem goes through StrNotNull. strSystem must not be Nothing once the
        ' collection has items. The first match in collection order wins.
        strSubSystem = SwString.StrNotNull(strSubSystem).ToLower


        Dim oneElement As ProjectDbVsdSystem
        For Each oneElement In Me
            If (oneElement.System.ToLower = strSystem) AndAlso _
                   (oneElement.SubSystem.ToLower = strSubSystem) Then

                ' Found the element; return it
                Return oneElement

            End If
        Next

        ' Not found
        Return Nothing

    End Function

End Class
