''' <summary>
''' Gives access to a container's shapes. Shapes can be added directly or from a master, with ids
''' optionally renumbered. Master ids can be remapped through an old-to-new dictionary, ids
''' reassigned from a generator, and shapes looked up by id.
''' </summary>
Public Interface ISwFlexVisioShapeProvider
    Function GetShapes() As List(Of SwFlexVisioShape)
    Function AddShapeFromMaster(ByRef mst As SwFlexVisioMaster, Optional boolUpdateShapeIds As Boolean = True) As SwFlexVisioShape
    Sub AddShape(ByRef shp As SwFlexVisioShape, Optional boolUpdateShapeIds As Boolean = True)
    Sub ApplyMasterTranslation(dictMasterIdTranslation As Dictionary(Of Integer, Integer))
    Sub ReassignShapeIds(nextId As SwFlexVisio.IdGenerator)
    Function GetShapeById(intId As Integer) As SwFlexVisioShape
End Interface
