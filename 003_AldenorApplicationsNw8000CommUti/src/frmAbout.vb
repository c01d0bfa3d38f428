Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The end year is read from the system clock at load, so the text follows the date the
        ' dialog is opened.
        lblCopyright.Text = _
            "Copyright © 2006-" & Now.Year.ToString & " Aldenor Technologies, Inc." & _
            vbCrLf & "All Rights Reserved."
        ' Read from the running assembly's metadata, independently of gAppGlobals.VersionNumber.
        Dim v As Version = Reflection.Assembly.GetExecutingAssembly.GetName.Version
        lblVersion.Text = _
            "Version " & _
            gAppGlobals.VersionNumber & _
            "  (Build " & _
            v.Major.ToString & "." & _
            v.Minor.ToString & "." & _
            v.Build.ToString & "." & _
            v.Revision.ToString & ")"
    End Sub
    ''' <summary>
    ''' Passing a URL to Process.Start opens it with the system's default web browser.
    ''' </summary>
    Private Sub lblAldenor_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblAldenor.LinkClicked
        Try
            System.Diagnostics.Process.Start("http://www.vendor-site.example")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Handled the same way as the other link, with a different fixed address.
    ''' </summary>
    Private Sub lblAldenorServices_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblAldenorServices.LinkClicked
        Try
            System.Diagnostics.Process.Start("http://services.vendor-site.example")
        Finally
        End Try
    End Sub

End Class
