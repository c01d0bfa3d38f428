' Wraps DsShape objects that carry Struxureware module cells, so that their position, module name,
' part number, BOM tag and class name can be read as typed properties. A list of these wrappers
' can be ordered by the SxwPosition cell. Power consumption comes from the controller registered
' under the last dot-separated segment of the shape class name, and is zero when no controller is
' found.
Imports visio = Microsoft.Office.Interop.Visio
Imports Aldenor.Applications.DesignerSuite.DsCellNames.PartDevice
Imports Aldenor.Types
Imports System.Collections.Generic

#Region "new base classes"


Public Class DsUcSxwShape
  Public Property DsShape As DsShape
  Public Sub New(ByVal dsshp As DsShape)
    DsShape = dsshp
  End Sub
  Public ReadOnly Property Position As Integer
    Get
      Return DsShape.GetCellIntegerValue(DsCellNames.Controllers.Struxureware.SxwPosition)
    End Get
  End Property
  Public ReadOnly Property ModuleName As String
    Get
      Return DsShape.GetCellStringValue(DsCellNames.Controllers.Struxureware.SxwModuleName)
    End Get
  End Property
  Public ReadOnly Property PartNumber As String
    Get
      Return DsShape.GetCellStringValue(DsCellNames.Part.PartNumber)
    End Get
  End Property
  Public ReadOnly Property BomTag As String
    Get
      Return DsShape.GetCellStringValue(DsCellNames.Part.BomTag)
    End Get
  End Property
  Public ReadOnly Property ShapeClassName As String
    Get
      Return DsShape.GetCellStringValue(DsCellNames.Admin.ShapeClassName)
    End Get
  End Property
  Public ReadOnly Property ControllerClassName As String
    Get
      ' Takes the text after the last ".", so a class name "Ds.Sxw.Unit" yields "Unit". The full
      ' class name is passed as the third argument.
      Return SwString.StrRightAfterLastString(ShapeClassName, ".", ShapeClassName)
    End Get
  End Property
  Public Function GetController() As DsUcController
    Return DsUcControllerDictionary.GetController(ControllerClassName, "")
  End Function
  Public Function PowerConsumption() As Double
    Dim dsshpController As DsUcController = GetController()
    ' A class name with no registered controller contributes 0.0 rather than failing.
    If dsshpController Is Nothing Then Return 0.0#
    Return dsshpController.PowerConsumption

  End Function
End Class

Public Class DsUcSxwShapeList
  Inherits List(Of DsUcSxwShape)
  Public Sub SortByPosition()
    Sort(New DsUcSxwShapeListPositionComparer())
  End Sub
End Class

Public Class DsUcSxwShapeListPositionComparer
  Implements IComparer(Of DsUcSxwShape)
  Public Function Compare(x As DsUcSxwShape, y As DsUcSxwShape) As Integer Implements IComparer(Of DsUcSxwShape).Compare
    ' Each comparison reads the cells again through Position. List.Sort is unstable, so shapes
    ' with equal positions may come out in any order.
    Return SwInteger.CompareGood(x.Position, y.Position)
  End Function
End Class
#End Region
