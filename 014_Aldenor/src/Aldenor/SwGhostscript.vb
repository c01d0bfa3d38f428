' Converts a PostScript file to PDF by running the Ghostscript ps2pdf batch file from a fixed
' install folder. GhostScriptPath picks that folder from the operating system's bitness, and the
' conversion overloads and the installed check build their paths from it. The String-returning
' overload only wraps the ByRef one, handing back its error text as the return value.
Imports System
Imports Aldenor.IO

Namespace Aldenor
Public Class SwGhostscript

    Public Shared GhostScriptPath32 As String = "C:\Program Files\gs\gs8.64"
    Public Shared GhostScriptPath64 As String = "C:\Program Files (x86)\gs\gs8.64"
    ''' <summary>
    ''' Built once at type initialization, after the two path fields above. Changing those fields
    ''' later does not move this path.
    ''' </summary>
    Public Shared GhostScriptPs2PdfBatchFile As String = $"{GhostScriptPath()}\lib\ps2pdf.bat"
    Public Shared GhostScriptDownloadFromGsUrl As String = "http://sourceforge.net/projects/ghostscript/files/GPL%20Ghostscript/8.64/gs864w32.exe"
    Public Shared GhostScriptDownloadFromSwtUrl As String = "http://downloads.example/Public/gs864w32.exe"

    Public Function PostscriptToPDF(strPsFileName As String, strPdfFileName As String) As String
        Dim strError As String = String.Empty
        PostscriptToPDF(strPsFileName, strPdfFileName, strError)
        Return strError
    End Function

    Public Shared Sub PostscriptToPDF(strPsFileName As String, strPdfFileName As String, ByRef strError As String)
        strError = String.Empty
        Try
            Dim strBinPath As String = $"{GhostScriptPath()}\bin;{GhostScriptPath()}\lib"
            Dim objProcessStartInfo As New System.Diagnostics.ProcessStartInfo
            ' The child's PATH holds only the Ghostscript bin and lib folders, so commands the
            ' batch file runs are looked up there alone.
            objProcessStartInfo.EnvironmentVariables("PATH") = strBinPath
            objProcessStartInfo.WorkingDirectory = $"{GhostScriptPath()}\lib"
            objProcessStartInfo.FileName = $"{GhostScriptPath()}\lib\ps2pdf.bat"
            ' The quotes keep file paths that contain spaces as single arguments.
            objProcessStartInfo.Arguments = $"""{strPsFileName}"" ""{strPdfFileName}"""
            objProcessStartInfo.Verb = "runas"
            objProcessStartInfo.UseShellExecute = False
            objProcessStartInfo.CreateNoWindow = True
            Using objProcess As System.Diagnostics.Process = System.Diagnostics.Process.Start(objProcessStartInfo)
                ' Waits at most 30 seconds and then returns without an error either way, so an
                ' empty error does not prove the PDF was written.
                objProcess.WaitForExit(30000)
            End Using
        Catch ex As Exception
            ' Only exceptions become error text; the process exit code is never read.
            strError = ex.Message
        End Try
    End Sub

    Public Shared Function GhostScriptPath() As String
        ' The folder is chosen by the bitness of the operating system, not of the running process.
        If Environment.Is64BitOperatingSystem Then Return GhostScriptPath64
        Return GhostScriptPath32
    End Function

    Public Shared Function IsGhostscriptInstalled() As Boolean
        Return SwFile.FileExists(GhostScriptPs2PdfBatchFile)
    End Function

End Class
End Namespace
