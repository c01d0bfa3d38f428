Imports Aldenor.IO

Namespace Ipc
    Partial Public Class VeltaLiaIpc

        ''' <summary>The other running copies of the studio (same program, other process ids).</summary>
        Public Shared Function GetStudioProcesses() As List(Of Process)
            Dim current As Process = Process.GetCurrentProcess
            Dim list As New List(Of Process)
            For Each p As Process In Process.GetProcessesByName(current.ProcessName)
                If p.Id <> current.Id Then list.Add(p)
            Next
            Return list
        End Function

        ''' <summary>
        ''' The drive letters other studios may be using. Their mappings cannot be asked for, so
        ''' while another studio runs every mapped letter counts as in use.
        ''' </summary>
        Public Shared Function GetOtherStudioDriveMappings(ByRef strError As String) As List(Of String)
            If GetStudioProcesses.Count = 0 Then Return New List(Of String)
            Return New List(Of String)(SwDriveMappings.MappedDriveLetters)
        End Function

    End Class
End Namespace
