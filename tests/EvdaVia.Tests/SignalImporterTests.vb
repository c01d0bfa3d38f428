' Tests the Signal project import. MakeProject writes five Btrieve tables as CSV .DAT files and
' creates an empty SQLite project database with a stale row in three tables.
' ImportProjectFromBtrieve copies the tables in, and Row reads the result back as one pipe-joined
' string. One test checks the message list and the converted values of a full import; the other
' removes PANEL.DAT and checks how far the import got before it stopped.
Imports System.Data.Odbc
Imports System.IO
Imports Aldenor.Qt.Node.Devices.Signal
Imports Aldenor.Types
Imports Xunit

Public Class SignalImporterTests
  ' A Signal project: its Btrieve tables as the stand-in's CSV .DAT files, and an empty project database (SQLite for the .mdb).
  Private Shared Function MakeProject(ByRef strMdb As String, ByRef strTemp As String) As String
    ' A GUID-named root keeps each test's project, temp folder and database apart; strMdb and
    ' strTemp go back to the caller through ByRef.
    Dim strRoot As String = Path.Combine(Path.GetTempPath(), "SignalImport-" & Guid.NewGuid.ToString)
    Dim strProject As String = Path.Combine(strRoot, "Project")
    strTemp = Path.Combine(strRoot, "Temp")
    Directory.CreateDirectory(strProject)
    Directory.CreateDirectory(strTemp)
    ' The padded project name checks trimming, and the apostrophe in the comment checks that
    ' quotes survive the import's inserts.
    File.WriteAllText(Path.Combine(strProject, "PROJECT.DAT"), "ProjectName,ProjectID,ProjectLocation,ProjectContact,ProjectPhone,ProjectComment" & vbLf & "  Lincoln School  ,1,Main St,Ann,555-0100,O'Brien wing" & vbLf)
    File.WriteAllText(Path.Combine(strProject, "SITE.DAT"), "SiteName,SiteID,ProjectID,SiteLocation,SiteContact,SitePhone,SiteComments" & vbLf & "North,10,1,Roof,Bob,555-0101," & vbLf)
    ' The coded fields 2, 6, 1, 9 and 2 (connect, baud, parity, handshake, duplex) are what the
    ' first test expects back as Direct, 9600, None, empty and Full.
    File.WriteAllText(Path.Combine(strProject, "GATEWAY.DAT"), "GatewayName,GatewayID,SiteID,GatewayLocation,GatewayComments,GatewayHardware,GatewayPhone,GatewayAccessID,GatewayPassID,GatewayConnect,GatewayPort,GatewayBaud,GatewayParity,GatewayByteLen,GatewayStopBits,GatewayHandshake,GatewayDuplex,GatewayPollFrequency,GatewayReminderAfter" & vbLf &
                      "GW1,100,10,Boiler room,,NW8000,555-0102,admin,secret,2,3,6,1,8,1,9,2,60,15" & vbLf)
    ' The address 3;12:7 mixes a semicolon and a colon; the import is expected to split it into
    ' the three PanelAddress columns that the database has and the file lacks.
    File.WriteAllText(Path.Combine(strProject, "PANEL.DAT"), "PanelVerboseName,PanelName,PanelID,SiteID,GatewayID,PanelLocation,PanelAddress,PanelAccessID,PanelPassID" & vbLf & "Boiler panel,P1,1000,10,100,Boiler room,3;12:7,,," & vbLf)
    ' The precision " 2 " is padded so the test sees it trimmed and stored as the integer 2.
    File.WriteAllText(Path.Combine(strProject, "POINT.DAT"), "PointDescriptor,PointVerboseName,PointPhysicalName,SiteID,GatewayID,PanelID,PointType,PointAttribute,PointEnglishUnits,PointPrecision,PointDigitalOn,PointDigitalOff,PointHistory,PointHelp,PointEngTable" & vbLf &
                      "HW supply temp,HWST,AI1,10,100,1000,AI,,DEG F, 2 ,,,Y,,1" & vbLf)

    strMdb = Path.Combine(strRoot, "Signal.mdb")
    ' SQLite creates the database file on first open, so the project database exists only once
    ' this block has run.
    Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strMdb)
      conn.Open()
      ' The tables mirror the .DAT columns as text, except the numeric gateway columns and
      ' PointPrecision. The three INSERTs leave old rows that a full import must replace and a
      ' stopped import must leave in the tables it never reached.
      For Each strSql As String In New String() {
          "CREATE TABLE Project (ProjectName TEXT, ProjectID TEXT, ProjectLocation TEXT, ProjectContact TEXT, ProjectPhone TEXT, ProjectComment TEXT)",
          "CREATE TABLE Site (SiteName TEXT, SiteID TEXT, ProjectID TEXT, SiteLocation TEXT, SiteContact TEXT, SitePhone TEXT, SiteComments TEXT)",
          "CREATE TABLE Gateway (GatewayName TEXT, GatewayID TEXT, SiteID TEXT, GatewayLocation TEXT, GatewayComments TEXT, GatewayHardware TEXT, GatewayPhone TEXT, GatewayAccessID TEXT, GatewayPassID TEXT, GatewayConnect TEXT, GatewayPort INTEGER, GatewayBaud INTEGER, GatewayParity TEXT, GatewayByteLen INTEGER, GatewayStopBits INTEGER, GatewayHandshake TEXT, GatewayDuplex TEXT, GatewayPollFrequency INTEGER, GatewayReminderAfter INTEGER)",
          "CREATE TABLE Panel (PanelVerboseName TEXT, PanelName TEXT, PanelID TEXT, SiteID TEXT, GatewayID TEXT, PanelLocation TEXT, PanelAddress TEXT, PanelAccessID TEXT, PanelPassID TEXT, PanelAddressNet TEXT, PanelAddressGcm TEXT, PanelAddressLcm TEXT)",
          "CREATE TABLE Point (PointDescriptor TEXT, PointVerboseName TEXT, PointPhysicalName TEXT, SiteID TEXT, GatewayID TEXT, PanelID TEXT, PointType TEXT, PointAttribute TEXT, PointEnglishUnits TEXT, PointPrecision INTEGER, PointDigitalOn TEXT, PointDigitalOff TEXT, PointHistory TEXT, PointHelp TEXT, PointEngTable TEXT)",
          "INSERT INTO Site (SiteName) VALUES ('old site')",
          "INSERT INTO Panel (PanelName) VALUES ('old panel')",
          "INSERT INTO Point (PointDescriptor) VALUES ('old point')"}
        Using cmd As New OdbcCommand(strSql, conn)
          cmd.ExecuteNonQuery()
        End Using
      Next
    End Using
    Return strProject
  End Function

  ''' <summary>
  ''' Reads every column of every row in order and joins them with "|". DBNull prints as empty, so a
  ''' NULL column shows as an empty slot, and a query with no rows gives an empty string.
  ''' </summary>
  Private Shared Function Row(ByVal strMdb As String, ByVal strSql As String) As String
    Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strMdb)
      conn.Open()
      Using cmd As New OdbcCommand(strSql, conn), r As OdbcDataReader = cmd.ExecuteReader()
        Dim astr As New List(Of String)
        While r.Read()
          For i As Integer = 0 To r.FieldCount - 1
            astr.Add(r.GetValue(i).ToString)
          Next
        End While
        Return String.Join("|", astr)
      End Using
    End Using
  End Function

  <Fact>
  Public Sub ImportsEveryTableIntoTheProjectDatabase()
    Dim strMdb As String = "", strTemp As String = ""
    Dim strProject As String = MakeProject(strMdb, strTemp)

    Dim ml As SwMessageCollection = VeltaLiaSignalProjectImporter.ImportProjectFromBtrieve(strProject, strTemp, strMdb)

    Assert.Equal(0, ml.ErrorCount)
    ' Index 4 is the fifth message: the copy of POINT, the fifth table after PROJECT, SITE,
    ' GATEWAY and PANEL.
    Assert.Equal("Copied 1 records from POINT to Point", ml(4).Message)
    ' Compaction is the last step of a successful import.
    Assert.StartsWith("Compacted Signal Project Database", ml.Last.Message)
    ' Plain fields are trimmed; quotes survive.
    Assert.Equal("Lincoln School|O'Brien wing", Row(strMdb, "SELECT ProjectName, ProjectComment FROM Project"))
    ' The table's old rows are gone.
    Assert.Equal("North", Row(strMdb, "SELECT SiteName FROM Site"))
    ' Coded gateway fields become their words (an unknown handshake code is empty); baud is a number.
    Assert.Equal("Direct|3|9600|None||Full|60", Row(strMdb, "SELECT GatewayConnect, GatewayPort, GatewayBaud, GatewayParity, GatewayHandshake, GatewayDuplex, GatewayPollFrequency FROM Gateway"))
    ' "3;12:7" splits into net, GCM and LCM addresses.
    Assert.Equal("3|12|7", Row(strMdb, "SELECT PanelAddressNet, PanelAddressGcm, PanelAddressLcm FROM Panel"))
    Assert.Equal("HW supply temp|2", Row(strMdb, "SELECT PointDescriptor, PointPrecision FROM Point"))
  End Sub

  <Fact>
  Public Sub MissingTableStopsTheImportAndKeepsLaterTablesAsTheyWere()
    Dim strMdb As String = "", strTemp As String = ""
    Dim strProject As String = MakeProject(strMdb, strTemp)
    ' Without PANEL.DAT, the import fails on the fourth table.
    File.Delete(Path.Combine(strProject, "PANEL.DAT"))

    Dim ml As SwMessageCollection = VeltaLiaSignalProjectImporter.ImportProjectFromBtrieve(strProject, strTemp, strMdb)

    Assert.Equal(SwMessageType.Fatal, ml.Last.MessageType)
    Assert.Equal("Unable to open table 'PANEL': The specified file cannot be found.", ml.Last.Message)
    ' The fatal error ends the import before the compaction step.
    Assert.DoesNotContain(ml, Function(m) m.Message.StartsWith("Compacted"))
    ' Earlier tables are replaced, the failing one is emptied, later ones keep their rows.
    Assert.Equal("North", Row(strMdb, "SELECT SiteName FROM Site"))
    ' SELECT * on the emptied Panel table returns no rows, hence the empty string.
    Assert.Equal("", Row(strMdb, "SELECT * FROM Panel"))
    Assert.Equal("old point", Row(strMdb, "SELECT PointDescriptor FROM Point"))
  End Sub
End Class
