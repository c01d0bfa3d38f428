Imports System.IO
Imports Aldenor.Applications.DesignerSuite

''' <summary>
''' Opens a project made for a test as the DesignerSuite start (015 start/modMain.vb) does: DsGlobals,
''' the launcher file (with "/" paths, as written here), and frmProjectExplorer.OpenProject. The
''' databases are SQLite files made from the start's own scripts (start/Databases, the sample's Sample.sql).
''' </summary>
Public Class DsStart
  Public Shared ReadOnly RepoRoot As String = FindRepoRoot()
  Public Shared ReadOnly StartDir As String = Path.Combine(RepoRoot, "015_AldenorApplicationsDesignerSuite", "start")
  ''' <summary>The start's build output: the program's folder with its Db, Templates and Resources.</summary>
  Public Shared ReadOnly StartBin As String = Path.Combine(StartDir, "bin", "Debug")

  Public Globals As DsGlobals
  Public Explorer As frmProjectExplorer
  Public ProjectDir As String

  Private Shared Function FindRepoRoot() As String
    Dim strDir As String = AppDomain.CurrentDomain.BaseDirectory
    Do Until Directory.Exists(Path.Combine(strDir, "015_AldenorApplicationsDesignerSuite"))
      strDir = Path.GetDirectoryName(strDir.TrimEnd("/"c))
    Loop
    Return strDir
  End Function

  ''' <summary>Runs an SQL script into a new SQLite file (what the start's build does with sqlite3).</summary>
  Public Shared Sub MakeDb(strSqlFile As String, strDbFile As String)
    Using p As Process = Process.Start(New ProcessStartInfo("/bin/sh", "-c ""sqlite3 '" & strDbFile & "' < '" & strSqlFile & "'""") With {.UseShellExecute = False})
      p.WaitForExit()
    End Using
  End Sub

  ''' <summary>A project folder with Sample.ds2, its Project Database, 01Drawings (the sample drawing) and 02Schedules.</summary>
  Public Shared Function Open(strTag As String) As DsStart
    Dim ds As New DsStart
    ds.ProjectDir = Path.Combine(Path.GetTempPath(), "DsProject-" & strTag & "-" & Guid.NewGuid.ToString("N"))
    Directory.CreateDirectory(Path.Combine(ds.ProjectDir, "01Drawings"))
    Directory.CreateDirectory(Path.Combine(ds.ProjectDir, "02Schedules"))
    MakeDb(Path.Combine(StartDir, "Sample Project", "Sample.sql"), Path.Combine(ds.ProjectDir, "Sample.ds2"))
    MakeDb(Path.Combine(StartDir, "Databases", "Project Database.sql"), Path.Combine(ds.ProjectDir, "Project Database.mdb"))
    File.Copy(Path.Combine(StartDir, "Sample Project", "01Drawings", "Sample Drawing.vsd"), Path.Combine(ds.ProjectDir, "01Drawings", "Sample Drawing.vsd"))
    Dim strLauncher As String = Path.Combine(ds.ProjectDir, "_~DS Launcher.dslaunch")
    File.WriteAllText(strLauncher, "<DesignerSuiteLauncher Version=""1""><Arguments><Ds2FileFullPath>" & ds.ProjectDir & "/Sample.ds2</Ds2FileFullPath></Arguments>" &
      "<Folders><Folder><Properties><Name>Project</Name><FullPath>" & ds.ProjectDir & "</FullPath></Properties><Folders>" &
      "<Folder><Properties><Name>01Drawings</Name><FullPath>" & ds.ProjectDir & "/01Drawings</FullPath></Properties></Folder>" &
      "<Folder><Properties><Name>02Schedules</Name><FullPath>" & ds.ProjectDir & "/02Schedules</FullPath></Properties></Folder>" &
      "</Folders></Folder></Folders></DesignerSuiteLauncher>")

    ' The program's settings file lives in the Windows folder: here the project's own, naming the start's folder.
    Dim strWinDir As String = Path.Combine(ds.ProjectDir, "windows")
    Directory.CreateDirectory(strWinDir)
    File.WriteAllText(Path.Combine(strWinDir, "Designer Suite 2005.ini"), "[application]" & vbLf & "InstallPath=" & StartBin & "/" & vbLf)
    Environment.SetEnvironmentVariable("WINDIR", strWinDir)
    ' The program runs in its own folder, where the part library (SwQLibrary.xml) is read by its bare name.
    Environment.CurrentDirectory = StartBin

    ' As modMain.Main, up to Application.Run.
    ds.Globals = New DsGlobals(True)
    DsGlobals.Current = ds.Globals
    Dim dslLauncher As New DsLauncher
    Dim strError As String = dslLauncher.Initialize(strLauncher)
    If strError <> "" Then Throw New Exception(strError)
    ds.Globals.Project.DsLauncher = dslLauncher
    ds.Globals.Project.Ds2FileFullPath = dslLauncher.Ds2FileFullPath()
    ds.Explorer = New frmProjectExplorer
    ds.Globals.Application.ProjectExplorerForm = ds.Explorer
    strError = ds.Explorer.OpenProject(ds.Globals)
    If strError <> "" Then Throw New Exception(strError)
    Return ds
  End Function
End Class
