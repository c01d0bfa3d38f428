' Checks the controller dictionary and two drawing helpers of the controller classes. The first
' test opens a project through DsStart so that the dictionary can load the shipped controllers,
' then looks one up and reads its list values. The other two build a controller in memory, draw
' onto a rectangle on a fresh Visio page and inspect the sub-shapes that result. Each Visio test
' starts its own Visio application and quits it at the end.
Imports Aldenor.Applications.DesignerSuite
Imports Microsoft.Office.Interop
Imports Xunit

Public Class ControllerDictionaryTests
  <Fact>
  Public Sub ShippedControllersLoadWithTheirBaseAndFillTheShapeClassList()
    DsStart.Open("controllers")
    ' Initialize returns an empty string on success and the error text otherwise, so comparing
    ' with "" shows the message when it fails.
    Assert.Equal("", DsUcControllerDictionary.Initialize(True))
    Dim strError As String = ""
    ' GetController reports a problem through the ByRef strError rather than by throwing, so the
    ' error is checked on its own before the controller is used.
    Dim ctlr As DsUcController = DsUcControllerDictionary.GetController("UC-8IO", strError)
    Assert.Equal("", strError)
    ' Width comes from the base controller, the part number from the controller itself.
    Assert.Equal(2.0, ctlr.Width)
    Assert.Equal("UC-8IO", ctlr.DefaultPartNumber)
    ' A "{FromMethod:ShapeClasses}" list offers the selectable controllers only.
    Assert.Equal(New String() {"UC-8IO"}, DsUcControllerDictionary.GetListControlValues(DsUcControllerDictionary.DsUcListControlValueType.ShapeClasses).ToArray())
  End Sub

  <Fact>
  Public Sub AResistorPointDrawnAgainPutsItsTextWhereItDidTheFirstTime()
    Dim ctlr As New DsUcController
    ' Two terminals on the top side, half a unit apart, give the resistor point its two ends, T1
    ' and T2.
    ctlr.Terminals.Add(New DsUcTerminal With {.TerminalID = "T1", .TerminalSide = DsUcTerminalSide.Top, .TerminalLeft = 0.5, .TerminalTop = 3})
    ctlr.Terminals.Add(New DsUcTerminal With {.TerminalID = "T2", .TerminalSide = DsUcTerminalSide.Top, .TerminalLeft = 1, .TerminalTop = 3})
    Dim pt As New DsUcPointTwoTerminalResistor With {.Controller = ctlr, .TerminalAID = "T1", .TerminalBID = "T2", .TextYOffset = 0.1}
    Dim visApp As New Visio.Application
    Dim visStencil As Visio.Document = visApp.Documents.Add("")
    ' The resistor master is looked up by name in this stencil document: a rectangle named
    ' "Resistor3" is dropped onto the stencil to make it a master.
    Dim shpResistor As Visio.Shape = visStencil.Pages(1).DrawRectangle(0, 0, 1, 0.1)
    shpResistor.Name = "Resistor3"
    visStencil.Drop(shpResistor, 0, 0)
    Dim shpParent As Visio.Shape = visApp.Documents.Add("").Pages(1).DrawRectangle(0, 0, 2, 3)
    ' Drawing twice puts two resistor shapes on the parent; the assert compares their
    ' User.TextYOffset cells, so a second draw that moved the text again would fail.
    pt.DrawLines(shpParent, visStencil)
    pt.DrawLines(shpParent, visStencil)
    Assert.Equal(Aldenor.Office.SwVisioShape.GetCellDoubleValue(shpParent.Shapes(1), "User.TextYOffset"),
                 Aldenor.Office.SwVisioShape.GetCellDoubleValue(shpParent.Shapes(2), "User.TextYOffset"))
    visApp.Quit()
  End Sub

  <Fact>
  Public Sub DecorateTerminalDrawsTheWireOfTheControllersOneNetworkTerminal()
    Dim ctlr As New DsUcController
    ctlr.Terminals.Add(New DsUcTerminal With {.TerminalID = "N1", .TerminalType = DsUcTerminalType.Network, .TerminalSide = DsUcTerminalSide.Left, .TerminalTop = 1})
    Dim visApp As New Visio.Application
    Dim visStencil As Visio.Document = visApp.Documents.Add("")
    Dim shpWire As Visio.Shape = visStencil.Pages(1).DrawLine(0, 0, 1, 0)
    shpWire.Name = "NetworkWire"
    visStencil.Drop(shpWire, 0, 0)
    Dim strDir As String = System.IO.Directory.CreateDirectory(System.IO.Path.Combine(System.IO.Path.GetTempPath(), "DsStencil-" & Guid.NewGuid.ToString("N"))).FullName
    ' Saving the stencil gives the open document the name UCStencil.vss, in a new folder under the
    ' temp path.
    visStencil.SaveAs(System.IO.Path.Combine(strDir, "UCStencil.vss"))
    Dim shpParent As Visio.Shape = visApp.Documents.Add("").Pages(1).DrawRectangle(0, 0, 2, 3)
    Call New DsUcDrawTerminals(shpParent, ctlr).DecorateTerminal()
    ' The controller's only terminal, N1, is a network terminal; its dropped wire is expected as
    ' the parent's first sub-shape, named after the NetworkWire master with a Dyn_ prefix.
    Assert.Equal("Dyn_NetworkWire", shpParent.Shapes(1).Name)
    visApp.Quit()
  End Sub
End Class
