' Runs an import script end to end through the script action the console uses, then checks the
' database it made and adds an enum value through the part library. The test writes a one-class
' library and a script into a fresh temp folder; the script creates Parts.mdb, makes a Parts table
' from the class and imports rows from a SELECT of constants. ExecuteAction reads the library by
' its bare name, so the current folder is switched to the temp folder around the call and restored
' afterwards. The results are read back over the SQLite ODBC driver.
Imports System.Data.Odbc
Imports System.IO
Imports Aldenor.DbManager
Imports Xunit

Public Class ImportScriptRunTests
  <Fact>
  Public Sub IndentedScriptBuildsAndFillsAnAccessDatabase()
    Dim strDir As String = Path.Combine(Path.GetTempPath(), "ImportScriptRun-" & Guid.NewGuid.ToString("N"))
    Directory.CreateDirectory(strDir)
    ' Database.Part has two string properties, MfgPartNumber and Description, and the queries
    ' below read the Parts table by these same names.
    File.WriteAllText(Path.Combine(strDir, "SwQLibrary.xml"),
      "<qlibrary xmlns=""SwQLibrary.xsd"" name=""parts"" version=""3"">" & vbLf &
      "  <classes>" & vbLf &
      "    <class name=""Database.Part"">" & vbLf &
      "      <properties>" & vbLf &
      "        <property name=""MfgPartNumber"" type=""string"" size=""40"" />" & vbLf &
      "        <property name=""Description"" type=""string"" size=""100"" />" & vbLf &
      "      </properties>" & vbLf &
      "    </class>" & vbLf &
      "  </classes>" & vbLf &
      "</qlibrary>")
    Dim strDb As String = Path.Combine(strDir, "Parts.mdb")
    ' The import queries the output database itself (querydb "out") and selects constants from
    ' _ClassIndex, so every row it yields carries PN 'V-21' and D 'Valve'; keyfields makes
    ' MfgPartNumber the key.
    File.WriteAllText(Path.Combine(strDir, "ImportScript.xml"),
      "<importscript xmlns=""SwImportScript.xsd"">" & vbLf &
      "  <databases>" & vbLf &
      "    <database tag=""out"" netprovider=""AccessOleDb"" filename=""" & strDb & """ />" & vbLf &
      "  </databases>" & vbLf &
      "  <actions>" & vbLf &
      "    <selectdatabase database=""out"" />" & vbLf &
      "    <createdatabase database=""out"" />" & vbLf &
      "    <createtable class=""Database.Part"" tabledest=""Parts"" />" & vbLf &
      "    <action action=""importrecords"" class=""Database.Part"" querydb=""out"" querysql=""SELECT 'V-21' AS PN, 'Valve' AS D FROM _ClassIndex"" tabledest=""Parts"" keyfields=""MfgPartNumber"">" & vbLf &
      "      <fields>" & vbLf &
      "        <field name=""MfgPartNumber"" value=""PN"" />" & vbLf &
      "        <field name=""Description"" value=""D"" />" & vbLf &
      "      </fields>" & vbLf &
      "    </action>" & vbLf &
      "  </actions>" & vbLf &
      "</importscript>")

    ' As 014's console runs a script action: RootPath and FileName; the library is loaded by its bare name from the current folder.
    Dim act As New Aldenor.Applications.Console.SwConsoleScriptAction With {.Parameters = New SwParameterCollection}
    act.Parameters.Add("RootPath", strDir)
    act.Parameters.Add("FileName", "ImportScript.xml")
    ' The old folder is kept so that the Finally block can put it back even if ExecuteAction
    ' throws, leaving later tests in the process in their own folder.
    Dim strOldDir As String = Environment.CurrentDirectory
    Dim msgs As Aldenor.Types.SwMessageCollection
    Try
      Environment.CurrentDirectory = strDir
      msgs = New ImportScript().ExecuteAction(act)
    Finally
      Environment.CurrentDirectory = strOldDir
    End Try
    ' Failures come back as messages rather than exceptions, and any swmsgError fails the assert
    ' with its own text.
    For Each msg As Aldenor.Types.SwMessage In msgs
      Assert.True(msg.MessageType <> Aldenor.Types.SwMessageType.swmsgError, msg.Message)
    Next
    ' The file is read back with the SQLite ODBC driver, whatever its .mdb name.
    Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strDb)
      conn.Open()
      Using cmd As New OdbcCommand("SELECT Description FROM Parts WHERE MfgPartNumber = 'V-21'", conn)
        Assert.Equal("Valve", cmd.ExecuteScalar())
      End Using
    End Using
    ' A value added to the library lands in the database's enum values with its new ID.
    Dim strError As String = ""
    ' The library is loaded again from the same XML, and AddPropertyValue writes the value "V21",
    ' shown as "Valve 21", for Description through a new connection to Parts.mdb.
    Dim qlib As QLibrary = QLibrary.LoadFromXmlFile(Path.Combine(strDir, "SwQLibrary.xml"), "SwQLibrary.xsd", strError)
    Dim qpv As QLibPropertyValue = qlib.AddPropertyValue(New Aldenor.Data.SwDbConnection(strDb), qlib.GetPropertyByFullName("Database.Part.Description"),
                                                         New QLibPropertyValue With {.PropertyValue = "V21", .PropertyDisplayValue = "Valve 21"}, strError)
    Assert.Equal("", strError)
    Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strDb)
      conn.Open()
      ' The PVID returned by AddPropertyValue keys the row in _PropertyValues_Enum and is joined
      ' into the SQL as a number.
      Using cmd As New OdbcCommand("SELECT PropertyDisplayValue FROM _PropertyValues_Enum WHERE PVID = " & qpv.PVID, conn)
        Assert.Equal("Valve 21", cmd.ExecuteScalar())
      End Using
    End Using
  End Sub
End Class
