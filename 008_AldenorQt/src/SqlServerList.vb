' Servers asks the SqlDataSourceEnumerator for the SQL Server instances visible on the network and
' keeps only those whose version starts with "9.00". It returns their names as a sorted list. The
' ODBC constants and odbc32.dll declarations sit alongside it as private members of the class.
Imports Aldenor.Data
Imports System.Text


Public Class SqlServerList
    ' Environment handle
    Private Const SQL_HANDLE_ENV As Short = 1
    ' Connection handle
    Private Const SQL_HANDLE_DBC As Short = 2
    ' Set ODBC version
    Private Const SQL_ATTR_ODBC_VERSION As Integer = 200
    Private Const SQL_OV_ODBC3 As Integer = 3
    ' Function return codes
    Private Const SQL_SUCCESS As Short = 0
    Private Const SQL_NEED_DATA As Short = 99
    ' Initial output buffer size
    Private Const DEFAULT_RESULT_SIZE As Short = 1024
    ' Create connection string
    Private Const SQL_DRIVER_STR As String = "DRIVER=SQL SERVER"

    Private Declare Function SQLAllocHandle Lib "odbc32.dll" (ByVal hType As Short, _
                  ByVal inputHandle As IntPtr, ByRef outputHandle As IntPtr) As Short

    Private Declare Function SQLSetEnvAttr Lib "odbc32.dll" (ByVal henv As IntPtr, _
        ByVal attribute As Integer, ByVal valuePtr As IntPtr, ByVal strLength As Integer) As Int16

    ''' <summary>
    ''' Declared Ansi, so the StringBuilder arguments are marshalled as single-byte ANSI character
    ''' buffers, not as UTF-16.
    ''' </summary>
    Private Declare Ansi Function SQLBrowseConnect Lib "odbc32.dll" _
         (ByVal hconn As IntPtr, ByVal inString As StringBuilder, _
          ByVal inStringLength As Short, ByVal outString As StringBuilder, _
          ByVal outStringLength As Short, ByRef outLengthNeeded As Short) As Short

    Private Declare Function SQLFreeHandle Lib "odbc32.dll" ( _
              ByVal hType As Short, ByVal handle As IntPtr) As Short


    ''' <summary>
    ''' Use the SQL server enumerator to return a list of the available servers running version 9.00.
    ''' </summary>
    Public Shared Function Servers(ByRef strError As String) As List(Of String)
        Dim arr() As String = Nothing
        Dim lst As List(Of String) = Nothing
        Try

            Dim instance As System.Data.Sql.SqlDataSourceEnumerator = _
              System.Data.Sql.SqlDataSourceEnumerator.Instance
            Dim table As System.Data.DataTable = instance.GetDataSources()

            lst = New List(Of String)

            Dim strServerName As String
            Dim strInstanceName As String
            Dim strVersion As String

            For Each row As System.Data.DataRow In table.Rows
                ' Each column is read through SwDataRow.GetStringValue with empty-string
                ' arguments. The checks below treat an empty server name as "no server".
                strServerName = SwDataRow.GetStringValue(row, "ServerName", "", "")
                strInstanceName = SwDataRow.GetStringValue(row, "InstanceName", "", "")
                strVersion = SwDataRow.GetStringValue(row, "Version", "", "")

                ' The version check is a plain prefix test, so "9.00.1399.06" passes while
                ' "10.0.1600.22" or "9.0" is rejected.
                If strServerName <> String.Empty AndAlso strVersion.StartsWith("9.00") Then
                    If strInstanceName <> String.Empty Then
                        ' Named instances are reported as server\instance, so server HOST with
                        ' instance INST1 becomes "HOST\INST1". A default instance keeps just the
                        ' server name.
                        strServerName = strServerName & "\" & strInstanceName
                    End If

                    lst.Add(strServerName)
                End If
            Next

            lst.Sort()
        Catch ex As Exception
            strError = ex.Message
        End Try

        Return lst
    End Function


End Class
