' Rebuilds a database by running SQL script files over one SwDbConnection. RecreateDatabase opens
' the connection and hands the command object to ExecuteSqlFromFile for each script in array
' order. It closes the connection afterwards. If the connection fails to open, the error is shown
' to the user and the result is False.
Imports Aldenor.Data
Public Class SwDbManager
  Private varSwConnection As SwDbConnection

  Public Sub New(ByVal strServerName As String, ByVal strDbName As String, ByVal isIntegratedSecurity As Boolean)
    varSwConnection = New SwDbConnection(strServerName, strDbName, isIntegratedSecurity)
  End Sub

  Public Sub New(ByVal strServerName As String, ByVal strDbName As String, ByVal isIntegratedSecurity As Boolean, ByVal strPassword As String)
    Me.New(strServerName, strDbName, isIntegratedSecurity)
    ' The password is set on the connection after the connection is built and before any Open.
    varSwConnection.Password = strPassword
  End Sub

  Public Function RecreateDatabase() As Boolean
    With varSwConnection
      Dim swCommand As SwDbCommand
      Dim errorMessage As String = ""
      swCommand = .Open(errorMessage)
      Dim result As Boolean = True
      Dim filesToRead As String() = New String() {
                      "DropTables.sql", "DropViews.sql", "CreateTables.sql", "CreateViews.sql", "InsertSetupData.sql", "TestData1.sql"}
      If Not swCommand Is Nothing Then
        Dim strFile As String
        For Each strFile In filesToRead
          result = ExecuteSqlFromFile(strFile, swCommand)
          ' Scripts run in the listed order, and the loop stops at the first file that reports
          ' failure, so the later scripts are skipped.
          If Not result Then Exit For
        Next
        swCommand.CloseConnection()
      Else
        MessageBox.Show(errorMessage)
        result = False
      End If
      Return result
    End With
  End Function
  Private Function ExecuteSqlFromFile(ByVal strFileName As String, ByVal varSwCmd As SwDbCommand) As Boolean
    Dim strSql As String = ""
    Dim bReturn As Boolean = True
    ' The path is relative to the current working directory. A missing script is skipped and
    ' counts as success.
    If System.IO.File.Exists(".\\DatabaseScripts\\" & strFileName) Then
      Dim varSr As Global.System.IO.FileStream
      varSr = Global.System.IO.File.OpenRead(".\\DatabaseScripts\\" & strFileName)
      Dim varStReader As New Global.System.IO.StreamReader(varSr)
      strSql = varStReader.ReadToEnd
      varStReader.Close()

      ' aplica el comando Go del Sql Server
      Dim arrCommands() As String = System.Text.RegularExpressions.Regex.Split(strSql, "^\s*GO\s*$", System.Text.RegularExpressions.RegexOptions.Multiline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase)
      Dim strErr As String = ""

      ' Every batch still runs after one fails; each error is shown, and the file is reported as
      ' failed.
      For Each strSqlCommand As String In arrCommands
        If Not varSwCmd Is Nothing Then
          varSwCmd.ExecuteNonQuery(strSqlCommand, strErr)

          If strErr <> "" Then
            MessageBox.Show(strErr)
            bReturn = False
          End If
        End If
      Next
    End If
    Return bReturn
  End Function

  Public Function RecreateTables() As Boolean
    Return True
  End Function
End Class
