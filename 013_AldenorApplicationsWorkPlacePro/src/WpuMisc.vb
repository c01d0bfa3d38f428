' Maps a utility file name to a display name or a command-line argument by its last four
' characters, compared case-insensitively.
Option Strict On
Option Explicit On 

Imports Aldenor.Types

Public Class WpuMisc

   ''' <summary>
   ''' Returns the display name for the file's extension; any unrecognised extension gives
   ''' &lt;Unknown&gt;.
   ''' </summary>
   Public Shared Function GetUtilityName(ByVal strFileName As String) As String
   Dim strExt As String

      strExt = SwString.StrRight(strFileName, 4).ToLower()
      If strExt = ".wpq" Then
         Return "Station Status"
      ElseIf strExt = ".wpb" Then
         Return "Backup/Transport"
      ElseIf strExt = ".wpc" Then
         Return "Data Collector"
      ElseIf strExt = ".wpr" Then
         Return "Report Generator"
      ElseIf strExt = ".wph" Then
         Return "Batch File"
      Else
         Return "<Unknown>"
      End If
   End Function

   ''' <summary>
   ''' .wpq and .wpr both map to RunReport, and any other extension gives an empty string.
   ''' </summary>
   Public Shared Function GetUtilityCmdArg(ByVal strFileName As String) As String
   Dim strExt As String

      strExt = SwString.StrRight(strFileName, 4).ToLower()
      If strExt = ".wpq" Then
         Return "RunReport"
      ElseIf strExt = ".wpb" Then
         Return "RunBackup"
      ElseIf strExt = ".wpc" Then
         Return "CollectData"
      ElseIf strExt = ".wpr" Then
         Return "RunReport"
      ElseIf strExt = ".wph" Then
         Return "RunBatch"
      Else
         Return ""
      End If
   End Function

End Class
