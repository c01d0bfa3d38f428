' Entry point: checks for an update, gives the terminal form an about form and display name, then
' runs it as the main window.
Imports Aldenor.Applications.Pm

Module modMain
    Public gAppGlobals As New AppGlobals

    Public Sub Main()
        gAppGlobals = New AppGlobals

        ' Check for update
        Dim url As String = "http://mailforward.vendor-site.example"
        Dim productName As String = "Project Mercury"
        gAppGlobals.CheckForApplicationUpdate( _
            url, productName, "Aldenor NW8000 Comm Utility Setup", True, Nothing)

        Dim About As New frmAbout

        Dim f As New frmCommTerminal

        f.HelpAboutForm = About
        f.ApplicationName = "Aldenor NW8000 Communications Utility"

        ' Blocks until the terminal form closes, so Main ends with it.
        Application.Run(f)
    End Sub

End Module
