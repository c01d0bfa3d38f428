Imports Aldenor.Applications.DesignerSuite
Imports Xunit

Public Class ControllerDictionaryTests
  <Fact>
  Public Sub ShippedControllersLoadWithTheirBaseAndFillTheShapeClassList()
    DsStart.Open("controllers")
    Assert.Equal("", DsUcControllerDictionary.Initialize(True))
    Dim strError As String = ""
    Dim ctlr As DsUcController = DsUcControllerDictionary.GetController("UC-8IO", strError)
    Assert.Equal("", strError)
    ' Width comes from the base controller, the part number from the controller itself.
    Assert.Equal(2.0, ctlr.Width)
    Assert.Equal("UC-8IO", ctlr.DefaultPartNumber)
    ' A "{FromMethod:ShapeClasses}" list offers the selectable controllers only.
    Assert.Equal(New String() {"UC-8IO"}, DsUcControllerDictionary.GetListControlValues(DsUcControllerDictionary.DsUcListControlValueType.ShapeClasses).ToArray())
  End Sub
End Class
