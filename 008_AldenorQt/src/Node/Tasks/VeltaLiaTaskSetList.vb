' A list of task sets that can be searched by name, ignoring case.
Namespace Node.Tasks


  Public Class VeltaLiaTaskSetList
    Inherits List(Of VeltaLiaTaskSet)

    Public Function FindByTaskSetName(ByVal strTaskSetName As String) As VeltaLiaTaskSet
      For Each qtTaskSet As VeltaLiaTaskSet In Me
        If qtTaskSet.SetName.ToLower = strTaskSetName.ToLower Then
          Return qtTaskSet
        End If
      Next

      Return Nothing
    End Function
  End Class
End Namespace
