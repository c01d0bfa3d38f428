' Drives the drawing-macro entry point DsForDrawings35.CallDs5 and several dialogs against project
' folders made by DsStart and drawings opened in Visio. Modal dialogs are answered by RunClicking,
' whose WinForms timer ticks every 300 ms on the UI thread while the call under test waits in a
' dialog's message loop, so each answer reaches its form once the form is shown. Every CallDs5
' call passes the tool name, the project database path and the start's binary folder with a
' trailing "/", and expects an empty string back. The tests that start Visio quit it at the end.
Imports System.IO
Imports System.Windows.Forms
Imports Aldenor.Applications.DesignerSuite
Imports Microsoft.Office.Interop
Imports Xunit

''' <summary>
''' The Designer Suite tools a drawing's macros call through DsForDrawings35.CallDs5, with the Visio
''' stand-in doing Visio's part (as examples/DrawingMacrosHost does).
''' </summary>
Public Class DrawingMacroToolTests
  ''' <summary>
  ''' Runs fnRun while a timer answers its dialogs as the user would: "form type:button" (clicked,
  ''' posted so that a dialog the click opens gets its answer too), "form type:control=text" (typed)
  ''' or "form type:" (the window closed).
  ''' </summary>
  Private Shared Function RunClicking(fnRun As Func(Of String), ParamArray astrAnswers() As String) As String
    ' The timer lives only while fnRun runs: the Using disposes it once fnRun returns, so no
    ' answers are given after the call ends.
    Using tmr As New Timer With {.Interval = 300}
      AddHandler tmr.Tick, Sub()
                             ' ToArray takes a snapshot of the open forms, because closing a form
                             ' inside the loop changes Application.OpenForms.
                             For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                               For Each strAnswer As String In astrAnswers
                                 ' The answer splits on both ":" and "=":
                                 ' "frmDsPartProperties:txtQuantity=3" gives form type, control
                                 ' and text, while "frmDsSmartClone:" gives two parts, the second
                                 ' one empty.
                                 Dim astr As String() = strAnswer.Split(":"c, "="c)
                                 ' Forms are matched by the short name of their type, and the same
                                 ' answer is applied again on every tick for as long as the form
                                 ' stays visible.
                                 If Not frm.Visible OrElse frm.GetType.Name <> astr(0) Then Continue For
                                 ' Close is posted with BeginInvoke, so it runs after this tick
                                 ' handler has returned.
                                 If astr(1) = "" Then frm.BeginInvoke(New MethodInvoker(AddressOf frm.Close)) : Continue For
                                 ' Find searches nested containers as well, and the first match is
                                 ' the one used.
                                 Dim ctl As Control = frm.Controls.Find(astr(1), True)(0)
                                 ' Text is set directly on each tick; a click is posted, so that a
                                 ' modal dialog it opens runs its loop outside this handler and
                                 ' later ticks can answer that dialog too.
                                 If astr.Length > 2 Then ctl.Text = astr(2) Else frm.BeginInvoke(New MethodInvoker(AddressOf CType(ctl, Button).PerformClick))
                               Next
                             Next
                           End Sub
      tmr.Start()
      ' fnRun runs on the timer's thread, so ticks fire only while fnRun pumps messages inside a
      ' modal dialog.
      Return fnRun()
    End Using
  End Function

  <Fact>
  Public Sub ControllerShapeBuilderDrawsTheShippedControllerOnThePage()
    Dim ds As DsStart = DsStart.Open("controllershape")
    Dim strVsd As String = Path.Combine(ds.ProjectDir, "01Drawings", "Sample Drawing.vsd")
    Dim visApp As New Visio.Application
    Dim visDoc As Visio.Document = visApp.Documents.Open(strVsd)
    ' OK on the new controller's properties; No to renaming other devices that refer to it.
    Assert.Equal("", RunClicking(Function() New DsForDrawings35().CallDs5(visApp, "BuildControllerShapes", ds.Globals.Project.ProjectDbFullPath(), 1, DsStart.StartBin & "/", "", 0, ""),
                                 "frmDsPartPropertiesController:btnOK", "DsUcRenameControllerForm:btnNo"))
    ' The drawing must be saved before Visio quits, because the assert below reads the .vsd file
    ' from disk.
    visDoc.Save()
    visApp.Quit()
    ' Finding the class name in the file's text shows that the new controller shape was written
    ' into the drawing.
    Assert.Contains("Ds.Shape.Controller.UC-8IO", File.ReadAllText(strVsd))
  End Sub

  <Fact>
  Public Sub ControllerShapeBuilderKeepsTheDefaultsItWritesIntoTheUserCells()
    Dim ds As DsStart = DsStart.Open("controllercells")
    Dim visApp As New Visio.Application
    visApp.Documents.Open(Path.Combine(ds.ProjectDir, "01Drawings", "Sample Drawing.vsd"))
    Assert.Equal("", RunClicking(Function() New DsForDrawings35().CallDs5(visApp, "BuildControllerShapes", ds.Globals.Project.ProjectDbFullPath(), 1, DsStart.StartBin & "/", "", 0, ""),
                                 "frmDsPartPropertiesController:btnOK", "DsUcRenameControllerForm:btnNo"))
    ' The builder hides a new controller's note label (User.U60 = 1); the dialog starts from it.
    Assert.True(Aldenor.Office.SwVisioShape.GetCellBooleanValue(visApp.ActivePage.Shapes("UC-8IO"), "User.U60"))
    visApp.Quit()
  End Sub

  <Fact>
  Public Sub ControllerPropertiesRefuseABomTagThatAnotherControllerHoldsInTheChosenSystem()
    Dim ds As DsStart = DsStart.Open("bomclash")
    Dim visApp As New Visio.Application
    visApp.Documents.Open(Path.Combine(ds.ProjectDir, "01Drawings", "Sample Drawing.vsd"))
    Dim shpOther As Visio.Shape = visApp.ActivePage.DrawRectangle(5, 5, 7, 8)
    Dim shp As Visio.Shape = visApp.ActivePage.DrawRectangle(1, 1, 3, 4)
    ' Both shapes get the UC-8IO controller class and "HVAC" in P14; only shpOther holds "AHU-1"
    ' in P11, the value the dialog's BOM tag is set to below.
    For Each s As Visio.Shape In {shpOther, shp}
      Aldenor.Office.SwVisioShape.SetCellStringValue(s, "Prop.DsShapeClassName", "Ds.Shape.Controller.UC-8IO")
      Aldenor.Office.SwVisioShape.SetCellStringValue(s, "Prop.P11", If(s Is shp, "UC", "AHU-1"))
      Aldenor.Office.SwVisioShape.SetCellStringValue(s, "Prop.P14", "HVAC")
      Aldenor.Office.SwVisioShape.SetCellStringValue(s, "Prop.P99", "")
    Next
    Using frm As New frmDsPartPropertiesController
      ' The dialog is filled from shp, the second rectangle, whose P11 holds "UC".
      Assert.Equal("", frm.Initialize(shp, ds.Globals, False))
      frm.Controls.Find("txtBomTag", True)(0).Text = "AHU-1"
      ' The system chosen is HVAC, with none of its text highlighted.
      CType(frm.Controls.Find("cbxSystem", True)(0), ComboBox).SelectionLength = 0
      ' The clash is shown and the dialog stays open; it does not go on to the rename question.
      Assert.Equal("False", RunClicking(Function() frm.OnOkButtonClick().ToString(), "MessageBoxForm:", "DsUcRenameControllerForm:btnNo"))
    End Using
    visApp.Quit()
  End Sub

  <Fact>
  Public Sub PartPropertiesWriteTheEditedQuantityIntoTheSelectedShape()
    Dim ds As DsStart = DsStart.Open("partprops")
    Dim strVsd As String = Path.Combine(ds.ProjectDir, "Sensor.vsd")
    ' The example drawing is copied into the project folder as Sensor.vsd, so the example file
    ' itself is never changed.
    File.Copy(Path.Combine(DsStart.RepoRoot, "examples", "DrawingMacrosHost", "Sample.vsd"), strVsd)
    Dim visApp As New Visio.Application
    Dim visDoc As Visio.Document = visApp.Documents.Open(strVsd)
    ' Selecting with 2, Visio's visSelect, makes the first shape the selection that the
    ' PartProperties tool works on.
    visApp.ActiveWindow.Select(visApp.ActivePage.Shapes(1), 2)
    Assert.Equal("", RunClicking(Function() New DsForDrawings35().CallDs5(visApp, "PartProperties", ds.Globals.Project.ProjectDbFullPath(), 1, DsStart.StartBin & "/", "", 0, ""),
                                 "frmDsPartProperties:txtQuantity=3", "frmDsPartProperties:btnOK"))
    ' The quantity typed as 3 is expected back as the string "3" in the shape's Prop.P13 cell.
    Assert.Equal("3", Aldenor.Office.SwVisioShape.GetCellStringValue(visApp.ActivePage.Shapes(1), "Prop.P13"))
    visApp.Quit()
  End Sub

  <Fact>
  Public Sub SmartCloneMakesAPlainShapeASmartClone()
    Dim ds As DsStart = DsStart.Open("smartclone")
    Dim visApp As New Visio.Application
    visApp.Documents.Open(Path.Combine(ds.ProjectDir, "01Drawings", "Sample Drawing.vsd"))
    ' A plain rectangle drawn here is the only selection when SmartClone runs.
    visApp.ActiveWindow.Select(visApp.ActivePage.DrawRectangle(1, 1, 2, 2), 2)
    Assert.Equal("", RunClicking(Function() New DsForDrawings35().CallDs5(visApp, "SmartClone", ds.Globals.Project.ProjectDbFullPath(), 1, DsStart.StartBin & "/", "", 0, ""),
                                 "frmDsSmartClone:"))
    ' Only the prefix is checked, so any class name that begins with Ds.Shape.SmartClone passes.
    Assert.StartsWith("Ds.Shape.SmartClone", Aldenor.Office.SwVisioShape.GetCellStringValue(visApp.ActivePage.Shapes(1), "Prop.DsShapeClassName"))
    visApp.Quit()
  End Sub

  <Fact>
  Public Sub SxwModuleOrderWritesTheModulesOrderIntoTheirShapes()
    Dim ds As DsStart = DsStart.Open("sxwmodules")
    Dim visApp As New Visio.Application
    ' The modules drawing is opened straight from the examples folder; the project made by DsStart
    ' supplies only the database path.
    visApp.Documents.Open(Path.Combine(DsStart.RepoRoot, "examples", "DrawingMacrosHost", "SxwModules.vsd"))
    Assert.Equal("", RunClicking(Function() New DsForDrawings35().CallDs5(visApp, "SxwModuleOrder", ds.Globals.Project.ProjectDbFullPath(), 1, DsStart.StartBin & "/", "", 0, ""),
                                 "DsUcFormSxwModuleOrder:btnOK"))
    ' The AS (position 1) is the base of the power supply after it; the I/O module without a position is not in use.
    Assert.Equal("From: 01:AS-1", Aldenor.Office.SwVisioShape.GetCellStringValue(visApp.ActivePage.Shapes(2), "User.SxwFromModuleName"))
    ' Shape 2's text is the position as two digits and then the module's name, "01:AS-1"; shape 4
    ' shows "??" where a position would go.
    Assert.Equal("?? : IO-2", Aldenor.Office.SwVisioShape.GetCellStringValue(visApp.ActivePage.Shapes(4), "User.SxwModuleName"))
    visApp.Quit()
  End Sub

  <Fact>
  Public Sub ControllerShapeBuilderReturnsTheErrorOfAClassWithNoController()
    DsStart.Open("nocontroller")
    Dim visApp As New Visio.Application
    ' StartShapeBuildProcess returns its error as text; the class list holds a single name that
    ' the dictionary does not have.
    Dim strError As String = New DsUcShapeBuilder().StartShapeBuildProcess(visApp.Documents.Add("").Pages(1), New List(Of String) From {"NoSuchController"}, Nothing, False, False, False)
    Assert.Equal("Unable to find Controller 'NoSuchController' in dictionary", strError)
    ' ScreenUpdating reads -1, Visio's True, so screen updating is back on when the build stops
    ' early.
    Assert.Equal(CShort(-1), visApp.ScreenUpdating)
    visApp.Quit()
  End Sub

  <Fact>
  Public Sub SystemPropertiesOkOnAMissingFileTellsSoAndReportsCancel()
    Using frm As New frmDsSystemProperties
      ' The stencil path is a new GUID name in the temp folder that is never created, so the file
      ' is missing when OK is clicked.
      frm.Initialize(Nothing, Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".vss"))
      Dim strSeen As String = ""
      Using tmr As New Timer With {.Interval = 300}
        AddHandler tmr.Tick, Sub()
                               Dim frmBox As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm")
                               ' A message box is closed first and the handler returns; strSeen
                               ' records the order of events, so "OK;box;" proves the message came
                               ' after the click.
                               If frmBox IsNot Nothing Then strSeen &= "box;" : frmBox.Close() : Return
                               ' OK is clicked only once, while nothing has been seen yet and the
                               ' dialog is visible.
                               If strSeen = "" AndAlso frm.Visible Then strSeen = "OK;" : frm.BeginInvoke(New MethodInvoker(AddressOf CType(frm.Controls.Find("btnOK", True)(0), Button).PerformClick))
                             End Sub
        tmr.Start()
        ' ShowDialog blocks and pumps messages, so the timer's ticks run while the dialog is open;
        ' Cancel is the result expected after the message.
        Assert.Equal(DialogResult.Cancel, frm.ShowDialog())
      End Using
      Assert.Equal("OK;box;", strSeen)
    End Using
  End Sub
End Class
