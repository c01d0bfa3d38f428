' Caches the reachability of the file server and the SQL Server as a status, and reads and writes
' user-set timeouts between the ini file and option controls. Each check probes again only when
' its status is Unknown or the caller asks for a recheck, so repeated calls are cheap until Reset
' runs. A timeout of 0 in the ini file stands for the default and maps to an unchecked box.
Imports Aldenor.IO
Imports Aldenor.Qt.Server

''' <summary>
''' The last known state of the file server and the SQL Server, so that a check is made once and
''' not on every call.
''' </summary>
Public Class VeltaLiaConnectivity

    ''' <summary>
    ''' Only FullyFunctional counts as success in the checks. Unknown is the state that forces the
    ''' next check to probe.
    ''' </summary>
    Public Enum ConnectionStatus
        Unknown = 0
        Unavailable = 1
        BadSchema = 2
        FullyFunctional = 3
    End Enum

    ''' <summary>
    ''' Both start as Unknown, so the first check of each server always probes.
    ''' </summary>
    Public Property FileServerStatus As ConnectionStatus = ConnectionStatus.Unknown
    Public Property SqlServerStatus As ConnectionStatus = ConnectionStatus.Unknown
    Public Property LastError As String = String.Empty

    ''' <summary>
    ''' Custom timeouts in seconds, kept in the ini file ([Connectivity]); 0 means the default.
    ''' </summary>
    Public Shared Sub LoadTimeoutControls(ByVal chkFileServer As CheckBox, ByVal nudFileServer As NumericUpDown,
                                          ByVal chkSqlServer As CheckBox, ByVal nudSqlServer As NumericUpDown,
                                          ByVal chkPmServer As CheckBox, ByVal nudPmServer As NumericUpDown)
        LoadTimeout("FileServerTimeoutSeconds", chkFileServer, nudFileServer)
        LoadTimeout("SqlServerTimeoutSeconds", chkSqlServer, nudSqlServer)
        LoadTimeout("PmServerTimeoutSeconds", chkPmServer, nudPmServer)
    End Sub

    Public Shared Sub SaveTimeoutValues(ByVal chkFileServer As CheckBox, ByVal nudFileServer As NumericUpDown,
                                        ByVal chkSqlServer As CheckBox, ByVal nudSqlServer As NumericUpDown,
                                        ByVal chkPmServer As CheckBox, ByVal nudPmServer As NumericUpDown)
        SaveTimeout("FileServerTimeoutSeconds", chkFileServer, nudFileServer)
        SaveTimeout("SqlServerTimeoutSeconds", chkSqlServer, nudSqlServer)
        SaveTimeout("PmServerTimeoutSeconds", chkPmServer, nudPmServer)
    End Sub

    Private Shared Sub LoadTimeout(ByVal strKey As String, ByVal chk As CheckBox, ByVal nud As NumericUpDown)
        ' A missing entry reads as 0, which leaves the box unchecked and the number control
        ' unchanged.
        Dim intSeconds As Integer = VeltaLiaGlobals.Current.IniFile.ReadInteger("Connectivity", strKey, 0)
        chk.Checked = (intSeconds > 0)
        ' The value is clamped because NumericUpDown rejects values outside its range. With a
        ' maximum of 300, an ini value of 900 shows as 300.
        If intSeconds > 0 Then nud.Value = Math.Max(nud.Minimum, Math.Min(nud.Maximum, intSeconds))
        ' The number can be edited only while its box is checked.
        nud.Enabled = chk.Checked
    End Sub

    Private Shared Sub SaveTimeout(ByVal strKey As String, ByVal chk As CheckBox, ByVal nud As NumericUpDown)
        ' An unchecked box writes 0, which LoadTimeout reads back as the default. A checked box
        ' writes the control's value as a whole number.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Connectivity", strKey, If(chk.Checked, Convert.ToInt32(nud.Value), 0).ToString)
    End Sub

    ''' <summary>
    ''' LastError is left as it was; only the two statuses are cleared, so the next checks probe
    ''' again.
    ''' </summary>
    Public Sub Reset()
        Me.FileServerStatus = ConnectionStatus.Unknown
        Me.SqlServerStatus = ConnectionStatus.Unknown
    End Sub

    Public Function CheckFileServer(ByVal strNetworkRootPath As String, ByVal boolRecheck As Boolean) As Boolean
        If boolRecheck OrElse Me.FileServerStatus = ConnectionStatus.Unknown Then
            ' An empty path is marked Unavailable without touching the disk.
            Me.FileServerStatus = If(strNetworkRootPath <> String.Empty AndAlso SwDirectory.DirectoryExists(strNetworkRootPath), ConnectionStatus.FullyFunctional, ConnectionStatus.Unavailable)
        End If
        Return Me.FileServerStatus = ConnectionStatus.FullyFunctional
    End Function

    ''' <summary>
    ''' BadSchema: the database answers but its version table cannot be read.
    ''' </summary>
    Public Function CheckSqlServer(ByVal strConnectionString As String, ByVal boolRecheck As Boolean) As Boolean
        If boolRecheck OrElse Me.SqlServerStatus = ConnectionStatus.Unknown Then
            Dim strReason As String = String.Empty
            ' When the database cannot be reached, the reason is kept in LastError and the version
            ' query is skipped.
            If Not VeltaLiaDatabase.DatabaseAccessable(strConnectionString, strReason) Then
                Me.LastError = strReason
                Me.SqlServerStatus = ConnectionStatus.Unavailable
            Else
                Dim verDatabase As Version = Nothing
                Dim verMinApplication As Version = Nothing
                ' A non-empty string from the version query means the version information could
                ' not be read. That result becomes BadSchema, not Unavailable.
                Me.LastError = VeltaLiaDatabase.GetDatabaseVersionInfo(strConnectionString, verDatabase, verMinApplication)
                If Me.LastError <> String.Empty Then
                    Me.SqlServerStatus = ConnectionStatus.BadSchema
                Else
                    Me.SqlServerStatus = ConnectionStatus.FullyFunctional
                End If
            End If
        End If
        Return Me.SqlServerStatus = ConnectionStatus.FullyFunctional
    End Function

End Class
