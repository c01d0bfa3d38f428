Namespace Node.Engineering
Public Class VeltaLiaEngineeringPointList
    Inherits List(Of VeltaLiaEngineeringPointNode)


	'------------------------------------------------------------------------
	' Function:     FindById()
	' Purpose:      Returns the point with the given id.
	' Arguments:    intPointId , the point id value of the point to find.
	' Returns:      The point.
	' Note:         Returns nothing if the point was not found.
	'------------------------------------------------------------------------
	Public Function FindById(intPointId As Integer) As VeltaLiaEngineeringPointNode
		' Linear search that returns the first match, so if two points share an id the later one
		' is never found.
		For Each qtPoint As VeltaLiaEngineeringPointNode In Me
			If (qtPoint.PointId.Value = intPointId) Then
				Return qtPoint
			End If
        Next
        Return Nothing
    End Function

	''' <summary>
	''' Builds a new list holding the result of Clone on each point, in the same order, so adding to
	''' or removing from the copy leaves this list unchanged.
	''' </summary>
	Public Shadows Function Clone() As VeltaLiaEngineeringPointList
		Dim listDest As New VeltaLiaEngineeringPointList
		For Each point As VeltaLiaEngineeringPointNode In Me
			listDest.Add(point.Clone(Of VeltaLiaEngineeringPointNode)())
		Next
		Return listDest
	End Function

	End Class
End Namespace
