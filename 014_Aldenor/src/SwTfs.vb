' Runs the TF.exe version-control command-line tool at a fixed install path to get, check out or
' add a single file. Each method quotes the path and passes 1000 to SwShell.RunProcess. It then
' appends a header line and the tool's output to the caller's strOutput and returns the error text
' that RunProcess reports.
Option Explicit On
Option Strict On

Public Class SwTfs
   Public Const TfsExePath As String = "C:\Program Files (x86)\Microsoft Visual Studio\2019\Enterprise\Common7\IDE\CommonExtensions\Microsoft\TeamFoundation\Team Explorer\TF.exe"

   ' Returns an empty string if successful or an error message string otherwise
   Public Shared Function GetLatestOnFile( _
                     ByVal strFileFullPath As String, _
                     ByRef strOutput As String) _
                     As String
      Dim strError As String = String.Empty
      Dim strRespons As String = String.Empty

      Aldenor.Windows.SwShell.RunProcess(TfsExePath, _
                                    "get """ + _
                                    strFileFullPath + """", _
                                    1000, _
                                    strRespons, _
                                    strError)

      ' strOutput is appended to rather than replaced, so one string can collect the log of
      ' several calls.
      strOutput = strOutput + "Checking out '" + strFileFullPath + "'" + vbCrLf
      strOutput = strOutput + strRespons

      Return strError
   End Function

   Public Shared Function CheckoutFile(ByVal strFileFullPath As String, _
                     ByRef strOutput As String) As String
      Dim strError As String = String.Empty
      Dim strRespons As String = String.Empty

      Aldenor.Windows.SwShell.RunProcess(TfsExePath,
                                    "checkout """ +
                                    strFileFullPath + """",
                                    1000,
                                    strRespons,
                                    strError)

      strOutput = strOutput + "Checking out '" + strFileFullPath + "'" + vbCrLf
      strOutput = strOutput + strRespons

      Return strError
   End Function

   ''' <summary>
   ''' Follows the same pattern as CheckoutFile with the add command. Quoting keeps a path that
   ''' contains spaces as one argument.
   ''' </summary>
   Public Shared Function AddFileToTfs(ByVal strFileFullPath As String,
                           ByRef strOutput As String) As String
      Dim strError As String = String.Empty
      Dim strRespons As String = String.Empty

      Aldenor.Windows.SwShell.RunProcess(TfsExePath,
                                    "add """ +
                                    strFileFullPath + """",
                                    1000,
                                    strRespons,
                                    strError)

      strOutput = strOutput + "Adding '" + strFileFullPath + "'" + vbCrLf
      strOutput = strOutput + strRespons

      Return strError
   End Function
End Class
