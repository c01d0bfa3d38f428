''' <summary>
''' Designer Suite 2005's program: opens the project of a launcher file, as Aldenor Studio starts it
''' ("Designer Suite 2005.exe" "&lt;_~DS Launcher.dslaunch&gt;" /AldenorStudio), in the Project Explorer.
''' </summary>
Module modMain

    Public Sub Main(ByVal args() As String)
        Application.EnableVisualStyles()

        Dim dsgGlobals As New DsGlobals(True)
        DsGlobals.Current = dsgGlobals
        dsgGlobals.Application.SpawnedByAldenorStudo = Array.Exists(args, Function(s) s.ToLower = "/aldenorstudio")

        Dim strError As String = "Usage: ""Designer Suite 2005.exe"" ""<launcher file>"" [/AldenorStudio]"
        Dim dslLauncher As New DsLauncher
        If args.Length > 0 AndAlso args(0).ToLower <> "/aldenorstudio" Then strError = dslLauncher.Initialize(args(0))
        If strError = "" Then
            dsgGlobals.Project.DsLauncher = dslLauncher
            dsgGlobals.Project.Ds2FileFullPath = dslLauncher.Ds2FileFullPath()
            Dim frm As New frmProjectExplorer
            dsgGlobals.Application.ProjectExplorerForm = frm
            strError = frm.OpenProject(dsgGlobals)
            If strError = "" Then Application.Run(frm)
        End If
        If strError <> "" Then MessageBox.Show(strError, dsgGlobals.Application.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Module
