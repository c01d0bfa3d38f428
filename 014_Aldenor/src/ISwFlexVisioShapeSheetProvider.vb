''' <summary>
''' Gives access to a ShapeSheet and to one cell by path, which can be created when it is absent.
''' </summary>
Public Interface ISwFlexVisioShapeSheetProvider
    Function GetShapeSheet() As SwFlexVisioShapeSheet
    Function GetDirectCell(strPath As String, boolCreateIfNotExist As Boolean) As SwFlexVisioCell
End Interface
