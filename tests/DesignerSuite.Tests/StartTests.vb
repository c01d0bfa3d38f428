' Runs the designer program in-process and inspects its windows. The first test loads the
' program's executable by reflection and calls its Main with a launcher path and a switch. While
' Main runs, a timer closes whatever window shows up and records that window's caption. The second
' test checks that the project tree's image list is filled.
Imports System.IO
Imports System.Windows.Forms
Imports Aldenor.Applications.DesignerSuite
Imports Xunit

Public Class StartTests
  <Fact>
  Public Sub StudioLaunchWithAnAbsoluteLauncherPathOpensTheProject()
    Dim ds As DsStart = DsStart.Open("studiolaunch")
    ' As the Studio starts the program: "<launcher file>" /AldenorStudio, the launcher's path absolute ("/…").
    Dim astrArgs As String() = {Path.Combine(ds.ProjectDir, "_~DS Launcher.dslaunch"), "/AldenorStudio"}
    Dim strSeen As String = Nothing
    ' A Windows Forms timer ticks only while this thread pumps messages, which the invoked Main
    ' must do. Closing the explorer, or any message box, ends the run and leaves that window's
    ' caption in strSeen, so an error box fails the assertion with its own text.
    Using tmr As New Timer With {.Interval = 300}
      AddHandler tmr.Tick, Sub()
                             For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                               If frm.Visible AndAlso (TypeOf frm Is frmProjectExplorer OrElse frm.GetType.Name = "MessageBoxForm") Then strSeen = frm.Text : frm.Close()
                             Next
                           End Sub
      tmr.Start()
      Reflection.Assembly.LoadFrom(Path.Combine(DsStart.StartBin, "Designer Suite 2005.exe")).GetType("Aldenor.Applications.DesignerSuite.modMain").GetMethod("Main").Invoke(Nothing, New Object() {astrArgs})
    End Using
    Assert.EndsWith(" - Sample.ds2", strSeen)
  End Sub

  <Fact>
  Public Sub ProjectTreeLoadsItsFolderImages()
    ' The folder types name their images with a leading backslash (\Pictures\ClosedFolder.bmp).
    Assert.NotEqual(0, DsStart.Open("folderimages").Explorer.ProjectTreeView.ImageList.Images.Count)
  End Sub
End Class
