Public Class frmAbout

    Public Sub Initialize()
        Me.Text = DalvirixTextTranslations.GetText("frmAbout", "")
        ' The logo is read from disk next to the application. If the file is missing, FromFile
        ' throws.
        pbLogo.Image = System.Drawing.Image.FromFile((Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash() & "Resources\HelpMenuLogo.JPG").Replace("\", "/"))
        lblVersion.Text = DalvirixTextTranslations.GetText("lblVersion", "") & ": " & DalvirixGlobals.Current.VersionNumber
        ' The year is taken from the clock each time the dialog opens.
        lblCopyRight.Text = DalvirixTextTranslations.GetText("lblCopyRight", "") & " © " & Date.Now.Year & " Dalvirix Aircontrols Inc., Dalvirix Automation AG"
    End Sub
End Class
