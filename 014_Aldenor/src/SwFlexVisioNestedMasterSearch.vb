''' <summary>
''' Looks up a ShapeSheet cell on a shape, and falls back to inherited values when the shape lacks
''' it.
''' </summary>
Public Class SwFlexVisioNestedMasterSearch
  Public Shared Function Search(strPath As String, boolCreateIfNotExist As Boolean, ByRef shp As SwFlexVisioShape) As SwFlexVisioCell
    Dim objCell = shp.GetDirectCell(strPath, False)
    ' A sub-shape's master lives on its top-level ancestor's master, so the search climbs the
    ' parent chain first and then looks up the matching sub-shape by ID.
    If objCell Is Nothing AndAlso shp.MasterShape <> -1 Then
      Dim objMostParent = shp
      While objMostParent.GetParentShape IsNot Nothing
        objMostParent = objMostParent.GetParentShape
      End While
      Dim objMaster = objMostParent.GetMasterShape(Nothing)
      If objMaster IsNot Nothing Then
        Dim objMasterShape = objMaster.GetShapeById(shp.MasterShape)
        objCell = objMasterShape?.GetDirectCell(strPath, False)
      End If
    End If
    If objCell Is Nothing AndAlso shp.MasterID <> -1 Then
      Dim objMaster = shp.GetMasterShape(Nothing)
      objCell = objMaster?.GetDirectCell(strPath, False)
    End If
    ' A local cell is created only after every inherited lookup fails; otherwise the result is
    ' Nothing.
    If objCell Is Nothing AndAlso boolCreateIfNotExist Then
      objCell = shp.GetDirectCell(strPath, True)
    End If
    Return objCell
  End Function
End Class
