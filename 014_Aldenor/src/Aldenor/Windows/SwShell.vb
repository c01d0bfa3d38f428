Namespace Aldenor.Windows

    Public Class SwShell

        ''' <summary>
        ''' Runs a program hidden, waits up to intTimeoutSec seconds and returns its exit code with what it
        ''' wrote to standard output and error. If it cannot start or times out (it is then killed), strError
        ''' says why and -1 is returned.
        ''' </summary>
        Public Shared Function RunProcess(ByVal strExePath As String, ByVal strArguments As String, ByVal intTimeoutSec As Integer,
                                          ByRef strStdOutput As String, ByRef strStdError As String) As Integer
            ' A program path written with "\" is given this platform's separator, so that Mono loads the program's assemblies from its folder.
            Dim psi As New ProcessStartInfo(strExePath.Replace("\"c, System.IO.Path.DirectorySeparatorChar), strArguments)
            psi.UseShellExecute = False
            psi.CreateNoWindow = True
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            Try
                Using proc As Process = Process.Start(psi)
                    Dim taskOut = proc.StandardOutput.ReadToEndAsync()
                    Dim taskErr = proc.StandardError.ReadToEndAsync()
                    If Not proc.WaitForExit(CInt(Math.Min(CLng(intTimeoutSec) * 1000, Integer.MaxValue))) Then
                        proc.Kill()
                        strStdOutput = taskOut.Result
                        strStdError = "'" & strExePath & "' did not finish within " & intTimeoutSec & " seconds."
                        Return -1
                    End If
                    strStdOutput = taskOut.Result
                    ' Mono's forms write this line themselves in about one start in sixteen (they read the pointer that
                    ' XSetLocaleModifiers returns as a one-byte bool); it is not the program's error.
                    strStdError = taskErr.Result.Replace("Could not set X locale modifiers" & vbLf, "")
                    Return proc.ExitCode
                End Using
            Catch ex As Exception
                strStdError = "Unable to run '" & strExePath & "': " & ex.Message
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Runs a command line through the command interpreter (cmd /c), as RunProcess.
        ''' </summary>
        Public Shared Function RunCommandLineCommand(ByVal strCommand As String, ByVal intTimeoutSec As Integer,
                                                     ByRef strOutput As String, ByRef strError As String) As Integer
            Return RunProcess("cmd.exe", "/c " & strCommand, intTimeoutSec, strOutput, strError)
        End Function

    End Class

End Namespace
