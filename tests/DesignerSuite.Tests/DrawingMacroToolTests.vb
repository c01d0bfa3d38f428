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
  ''' Runs fnRun while a timer answers its dialogs as the user would: "form type:button" pairs, each
  ''' clicked when shown (posted, so that a dialog the click opens gets its answer too).
  ''' </summary>
  Private Shared Function RunClicking(fnRun As Func(Of String), ParamArray astrAnswers() As String) As String
    Using tmr As New Timer With {.Interval = 300}
      AddHandler tmr.Tick, Sub()
                             For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                               For Each strAnswer As String In astrAnswers
                                 If frm.Visible AndAlso frm.GetType.Name = strAnswer.Split(":"c)(0) Then frm.BeginInvoke(New MethodInvoker(AddressOf CType(frm.Controls.Find(strAnswer.Split(":"c)(1), True)(0), Button).PerformClick))
                               Next
                             Next
                           End Sub
      tmr.Start()
      Return fnRun()
    End Using
  End Function

  <Fact>
  Public Sub ControllerShapeBuilderDrawsTheShippedControllerOnThePage()
    Dim ds As DsStart = DsStart.Open("i21ucshape")
    Dim strVsd As String = Path.Combine(ds.ProjectDir, "01Drawings", "Sample Drawing.vsd")
    Dim visApp As New Visio.Application
    Dim visDoc As Visio.Document = visApp.Documents.Open(strVsd)
    ' OK on the new controller's properties; No to renaming other devices that refer to it.
    Assert.Equal("", RunClicking(Function() New DsForDrawings35().CallDs5(visApp, "BuildControllerShapes", ds.Globals.Project.ProjectDbFullPath(), 1, DsStart.StartBin & "/", "", 0, ""),
                                 "frmDsPartPropertiesController:btnOK", "DsUcRenameControllerForm:btnNo"))
    visDoc.Save()
    visApp.Quit()
    Assert.Contains("Ds.Shape.Controller.UC-8IO", File.ReadAllText(strVsd))
  End Sub
End Class
