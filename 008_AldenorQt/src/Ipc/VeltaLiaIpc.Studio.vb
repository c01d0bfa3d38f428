Imports Aldenor.IO

Namespace Ipc
    Partial Public Class VeltaLiaIpc

        ''' <summary>The other running copies of the studio (same program, other process ids).</summary>
        Public Shared Function GetStudioProcesses() As List(Of Process)
            Dim current As Process = Process.GetCurrentProcess
            Dim list As New List(Of Process)
            ' Under Mono every program runs as mono/mono-sgen: a Studio is this runtime's process whose first argument past
            ' the runtime's options is the Studio's exe (not a wrapper that starts it: xvfb-run's shell, timeout).
            Dim strExe As String = System.IO.Path.GetFileName(If(VeltaLiaGlobals.Current.StudioForm Is Nothing, Reflection.Assembly.GetEntryAssembly(), VeltaLiaGlobals.Current.StudioForm.GetType().Assembly).Location)
            For Each p As Process In If(Type.GetType("Mono.Runtime") Is Nothing, Process.GetProcessesByName(current.ProcessName), Process.GetProcesses())
                If p.Id = current.Id Then Continue For
                If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso Not IsStudioCommandLine(p, strExe) Then Continue For
                list.Add(p)
            Next
            Return list
        End Function

        Private Shared Function IsStudioCommandLine(p As Process, strExe As String) As Boolean
            Try
                If p.MainModule.FileName <> Process.GetCurrentProcess.MainModule.FileName Then Return False
                Dim strArg As String = System.IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(ChrW(0)).Skip(1).FirstOrDefault(Function(a) Not a.StartsWith("-"))
                Return strArg IsNot Nothing AndAlso System.IO.Path.GetFileName(strArg).Equals(strExe, StringComparison.OrdinalIgnoreCase)
            Catch ex As Exception
                Return False
            End Try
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
