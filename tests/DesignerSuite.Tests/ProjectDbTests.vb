' Checks two project-database operations against databases built on the fly through the SQLite
' ODBC driver. Renaming a folder must rewrite the relative file names stored in VsdFiles. Saving a
' folder type's file-name filter must persist even when no filter row existed for that type. Each
' test creates a uniquely named temporary file, runs its schema and seed SQL, and closes that
' connection before handing the path to the classes under test, which open the file themselves.
Imports System.Data.Odbc
Imports System.IO
Imports Aldenor.Applications.DesignerSuite
Imports Xunit

Public Class ProjectDbTests
  <Fact>
  Public Sub FolderRenameMovesOnlyThatFoldersFilesInVsdFiles()
    ' The project database is an SQLite file here (the stand-in for the Access file).
    Dim strDb As String = Path.Combine(Path.GetTempPath(), "ProjectDb-" & Guid.NewGuid.ToString & ".mdb")
    Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strDb)
      conn.Open()
      ' The three rows test the prefix rule: 'Mech\' matches directly, 'Mechanical\' shares the
      ' letters but not the folder boundary, and 'mech\Sub\' differs in case and lies one folder
      ' deeper.
      For Each strSql As String In New String() {
          "CREATE TABLE VsdFiles (FileID INTEGER PRIMARY KEY, FileName TEXT, TSFileNameLastScanned DATETIME, TSPagesLastScanned DATETIME, TSShapesLastScanned DATETIME, DisplayOrder INTEGER, IsSelected BIT, IsDsreSelected BIT, IsFileFound BIT)",
          "INSERT INTO VsdFiles (FileID, FileName, DisplayOrder, IsFileFound) VALUES (1, 'Mech\AHU-1.vsd', 1, 1)",
          "INSERT INTO VsdFiles (FileID, FileName, DisplayOrder, IsFileFound) VALUES (2, 'Mechanical\AHU-2.vsd', 2, 1)",
          "INSERT INTO VsdFiles (FileID, FileName, DisplayOrder, IsFileFound) VALUES (3, 'mech\Sub\VAV.vsd', 3, 1)"}
        Using cmd As New OdbcCommand(strSql, conn)
          cmd.ExecuteNonQuery()
        End Using
      Next
    End Using

    ' ProjectDb gets only the file path and the project root; the seeding connection is already
    ' closed at this point.
    Dim pdb As New ProjectDb(strDb, "C:\Jobs\School", Nothing, "", False)
    ' Both folders are full paths under the project root given as the third argument, while the
    ' stored names are relative, so 'C:\Jobs\School\Mech' corresponds to the stored 'Mech\'
    ' prefix; an empty string means success.
    Assert.Equal("", pdb.RenameFolderInVsdFileTable("C:\Jobs\School\Mech", "C:\Jobs\School\HVAC", "C:\Jobs\School"))

    Dim strError As String = ""
    ' The table is read back through the ProjectDb's own connection, so the checks see what the
    ' rename wrote.
    Dim tblFiles As New ProjectDbVsdFileTable(pdb.ProjectDbConnection)
    Assert.Equal("", tblFiles.LoadFromDatabase("SELECT * FROM VsdFiles ORDER BY FileID", ProjectDbVsdFileTableGeneratedBase.LoadFromDatabaseFlags.None))
    ' The prefix match ignores case and stops at the folder's end: "Mechanical\" stays.
    Assert.Equal(1, tblFiles.FindByFileName("HVAC\AHU-1.vsd", strError).FileID)
    Assert.Equal(2, tblFiles.FindByFileName("Mechanical\AHU-2.vsd", strError).FileID)
    ' Trace: 'mech\Sub\VAV.vsd' matches 'Mech\' without regard to case, only that prefix is
    ' replaced, and the subfolder part 'Sub\VAV.vsd' is kept, giving 'HVAC\Sub\VAV.vsd'.
    Assert.Equal(3, tblFiles.FindByFileName("HVAC\Sub\VAV.vsd", strError).FileID)
  End Sub

  <Fact>
  Public Sub AFilterSetOnAFolderTypeWithoutAFilterRowIsKept()
    ' One folder type '00' exists and tblFolderTypesFilters is left empty, which is the case under
    ' test.
    Dim strDb As String = Path.Combine(Path.GetTempPath(), "FolderTypes-" & Guid.NewGuid.ToString & ".ds2")
    Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strDb)
      conn.Open()
      For Each strSql As String In New String() {
          "CREATE TABLE tblFolderTypes (strCode TEXT PRIMARY KEY, strDescription TEXT, fSearch INTEGER, strIconFile TEXT, strSelectedIconFile TEXT, strFadedIconFile TEXT, strSelectedFadedIconFile TEXT)",
          "CREATE TABLE tblFolderTypesFilters (strCode TEXT, strFilter TEXT)",
          "INSERT INTO tblFolderTypes (strCode, strDescription, fSearch) VALUES ('00', 'General', 0)"}
        Using cmd As New OdbcCommand(strSql, conn)
          cmd.ExecuteNonQuery()
        End Using
      Next
    End Using

    ' The file is given through FileName rather than through the constructor's connection string,
    ' which is left empty.
    Dim swConn As New Aldenor.Data.SwDbConnection(SwDbNetProvider.AccessOleDb, "") With {.FileName = strDb}
    Dim strError As String = ""
    Dim tbl As New DsFolderTypeTable(DsProject.LoadFolderTypeTable(swConn, strError).dtFolderTypes, Nothing, swConn)
    ' Setting '*.vsd' on '00' has no existing filter row to update, so the row must be added; the
    ' six empty strings leave the array argument's entries blank.
    tbl.UpdateFolderTypeInfo("00", "General", "*.vsd", New String() {"", "", "", "", "", ""}, False)
    ' The table is loaded again from the file, not taken from tbl, so the assertion shows the
    ' filter reached the database.
    Assert.Equal("*.vsd", DsProject.LoadFolderTypeTable(swConn, strError).GetFileNameFilter("00"))
  End Sub
End Class
