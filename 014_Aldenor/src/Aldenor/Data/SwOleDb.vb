' Runs SQL text on an OLE DB command that the caller has already opened, by setting its
' CommandText and calling the matching ADO.NET method. Each wrapper first clears the ByRef
' strError, then turns any exception into its message there and returns a neutral value (0,
' Nothing or empty), so callers check strError after every call. ExecuteDataRow builds on
' ExecuteDataTable, which builds on ExecuteDataSet, and CreateProcedure builds on ExecuteNonQuery.
' GetFilenameFromDSN separately finds the file behind an ODBC DSN.
Imports System.Data.OleDb

Namespace Aldenor.Data

  ''' <summary>
  ''' SQL on an open OLE DB command (SwDbConnection.OleDbOpen). Errors come back in strError.
  ''' </summary>
  Public Class SwOleDb

    Public Shared Sub CloseDatabase(cmd As OleDbCommand)
      Try
        ' Errors while closing are swallowed, so this can be called on any path, including after a
        ' failed open.
        If cmd IsNot Nothing AndAlso cmd.Connection IsNot Nothing Then cmd.Connection.Close()
      Catch
      End Try
    End Sub

    Public Shared Function ExecuteNonQuery(cmd As OleDbCommand, strSql As String, ByRef strError As String) As Integer
      strError = String.Empty
      Try
        cmd.CommandText = strSql
        Return cmd.ExecuteNonQuery()
      Catch ex As Exception
        strError = ex.Message
        ' A failure returns 0, the same as a statement that affects no rows, so only strError
        ' tells them apart.
        Return 0
      End Try
    End Function

    ''' <summary>
    ''' The first column of the first row; Nothing for no row, a null value or an error.
    ''' </summary>
    Public Shared Function ExecuteScalar(cmd As OleDbCommand, strSql As String, ByRef strError As String) As Object
      strError = String.Empty
      Try
        cmd.CommandText = strSql
        Dim obj As Object = cmd.ExecuteScalar()
        If TypeOf obj Is DBNull Then Return Nothing
        Return obj
      Catch ex As Exception
        strError = ex.Message
        Return Nothing
      End Try
    End Function

    Public Shared Function ExecuteDataSet(cmd As OleDbCommand, strSql As String, strTableName As String, ByRef strError As String) As DataSet
      strError = String.Empty
      Try
        cmd.CommandText = strSql
        Dim ds As New DataSet
        ' Only the adapter is disposed; the command and its connection stay with the caller. Fill
        ' adds a table named strTableName to the fresh DataSet, and ExecuteDataTable looks it up
        ' under that name.
        Using da As New OleDbDataAdapter(cmd)
          da.Fill(ds, strTableName)
        End Using
        Return ds
      Catch ex As Exception
        strError = ex.Message
        Return Nothing
      End Try
    End Function

    Public Shared Function ExecuteDataTable(cmd As OleDbCommand, strSql As String, strTableName As String, ByRef strError As String) As DataTable
      Dim ds As DataSet = ExecuteDataSet(cmd, strSql, strTableName, strError)
      If ds Is Nothing Then Return Nothing
      Return ds.Tables(strTableName)
    End Function

    ''' <summary>
    ''' The first row, or Nothing (with strError empty) when there is none.
    ''' </summary>
    Public Shared Function ExecuteDataRow(cmd As OleDbCommand, strSql As String, strTableName As String, ByRef strError As String) As DataRow
      Dim dt As DataTable = ExecuteDataTable(cmd, strSql, strTableName, strError)
      If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
      Return dt.Rows(0)
    End Function

    ''' <summary>
    ''' Saves strSql as the query strName (Jet's CREATE PROCEDURE).
    ''' </summary>
    Public Shared Function CreateProcedure(cmd As OleDbCommand, strName As String, strSql As String, ByRef strError As String) As Integer
      Return ExecuteNonQuery(cmd, "CREATE PROCEDURE [" & strName & "] AS " & strSql, strError)
    End Function

    ''' <summary>
    ''' The database file an ODBC DSN names (its DBQ or Database entry), from the registry or odbc.ini.
    ''' </summary>
    Public Shared Function GetFilenameFromDSN(strDsn As String, ByRef strError As String) As String
      strError = String.Empty
      Try
        ' The current user's entry is tried before the machine-wide one. Only DBQ is read here,
        ' and a missing key or value gives an empty string and moves on.
        For Each strKey As String In {"HKEY_CURRENT_USER\Software\ODBC\ODBC.INI\", "HKEY_LOCAL_MACHINE\Software\ODBC\ODBC.INI\"}
          Dim strFile As String = CStr(Microsoft.Win32.Registry.GetValue(strKey & strDsn, "DBQ", Nothing))
          If strFile <> "" Then Return strFile
        Next
        ' The per-user .odbc.ini in the profile folder is tried before /etc/odbc.ini, and a
        ' missing file is skipped.
        For Each strIni As String In {System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".odbc.ini"), "/etc/odbc.ini"}
          If Not System.IO.File.Exists(strIni) Then Continue For
          Dim boolInDsn As Boolean = False
          For Each strLine As String In System.IO.File.ReadAllLines(strIni)
            strLine = strLine.Trim
            ' Every section header resets the flag case-insensitively, so only keys under [strDsn]
            ' count. For example, "dbq = C:\data\x.mdb" under [Sales] returns "C:\data\x.mdb" when
            ' strDsn is "sales".
            If strLine.StartsWith("[") Then boolInDsn = String.Compare(strLine, "[" & strDsn & "]", True) = 0
            Dim intEquals As Integer = strLine.IndexOf("="c)
            If boolInDsn AndAlso intEquals > 0 Then
              Dim strName As String = strLine.Substring(0, intEquals).Trim.ToUpper
              If strName = "DBQ" OrElse strName = "DATABASE" Then Return strLine.Substring(intEquals + 1).Trim
            End If
          Next
        Next
        ' Reached only when neither source names a file; the empty return then comes with this
        ' message.
        strError = "DSN '" & strDsn & "' not found"
      Catch ex As Exception
        strError = ex.Message
      End Try
      Return String.Empty
    End Function

  End Class

End Namespace
