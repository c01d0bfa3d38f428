' Runs Studio cloud commands by building a VeltaLiaStudioAutomationHelper from launch commands and
' calling ProcessCloudCommand. The main test inserts a project, a node and a file row, and writes
' the server copy of the file. AddNewStudioFile is expected to copy that server file to
' FileTempLocation. ProcessFileChangeInCloud is expected to take the changed temp file back as the
' next version. The other test passes a file id with no row and expects a
' VeltaLiaStudioServiceException.
Imports System.IO
Imports Aldenor.Data
Imports Aldenor.Qt
Imports Xunit

''' <summary>
''' The Studio's cloud functions as a service launch file names them (modMain runs
''' VeltaLiaStudioAutomationHelper.ProcessCloudCommand with the launch commands), on a server file of a project made here.
''' </summary>
<Collection("Studio")>
Public Class StudioCloudTests

    Public Sub New(fixture As StudioFixture)
    End Sub

    <Fact>
    Public Sub CloudFunctions_WriteTheServerFileForTheCloud_AndTakeTheCloudsChangeAsNextVersion()
        Dim conn As SwDbConnection = Aldenor.Qt.Server.VeltaLiaDatabase.GetConnection()
        Dim strError As String = ""
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(conn, "INSERT INTO VeltaLiaProjects (ProjectName, ProjectPath) VALUES (?, ?)", "Cloud18", "Cloud18"))
        ' The highest ProjectId is taken to be the row just inserted.
        Dim intProjectId As Integer = conn.ExecuteScalarInteger("SELECT MAX(ProjectId) FROM VeltaLiaProjects", strError)
        Try
            Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(conn, "INSERT INTO VeltaLiaGraphNodes (QTNID, ProjectId, Name) VALUES (?, ?, ?)", 18, intProjectId, "Docs"))
            ' Version 2 is stored so the cloud change can be traced to version 3.
            Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(conn, "INSERT INTO VeltaLiaFiles (ProjectId, NodeId, FileName, VersionNumber) VALUES (?, ?, ?, ?)", intProjectId, 18, "Plan18.txt", 2))
            Dim intFileId As Integer = conn.ExecuteScalarInteger("SELECT MAX(FileId) FROM VeltaLiaFiles", strError)
            File.WriteAllText(Aldenor.Qt.Server.VeltaLiaServerSynch.GetNodeFolder(18, intProjectId, True) & "Plan18.txt", "studio plan")
            Dim strTemp As String = Path.Combine(Path.GetTempPath(), "cloud18-" & intFileId & ".txt")
            ' Each call builds a new helper with the same project, file, user and temp path; only
            ' the cloud function differs.
            Dim fnRun = Sub(fn As VeltaLiaLaunchCommands.CloudFunctionType) Call New VeltaLiaStudioAutomationHelper(New VeltaLiaLaunchCommands With {
                            .CloudFunction = fn, .ProjectId = intProjectId, .FileId = intFileId, .UserId = 1, .FileTempLocation = strTemp}).ProcessCloudCommand()

            fnRun(VeltaLiaLaunchCommands.CloudFunctionType.AddNewStudioFile)
            Assert.Equal("studio plan", File.ReadAllText(strTemp))

            File.WriteAllText(strTemp, "cloud plan")
            fnRun(VeltaLiaLaunchCommands.CloudFunctionType.ProcessFileChangeInCloud)
            Assert.Equal("cloud plan", File.ReadAllText(Aldenor.Qt.Server.VeltaLiaServerSynch.GetFilePath(intFileId)))
            ' Version 2 plus one gives 3. "cloud plan" is 10 characters, which is the expected
            ' FileSize.
            Assert.Equal(3, conn.ExecuteScalarInteger("SELECT VersionNumber FROM VeltaLiaFiles WHERE FileId = " & intFileId, strError))
            Assert.Equal(10, conn.ExecuteScalarInteger("SELECT FileSize FROM VeltaLiaFiles WHERE FileId = " & intFileId, strError))
        Finally
            ' Cleanup goes from files to nodes to the project and runs even when an assertion
            ' fails.
            VeltaLiaStudioSql.ExecuteNonQuery(conn, "DELETE FROM VeltaLiaFiles WHERE ProjectId = ?", intProjectId)
            VeltaLiaStudioSql.ExecuteNonQuery(conn, "DELETE FROM VeltaLiaGraphNodes WHERE ProjectId = ?", intProjectId)
            VeltaLiaStudioSql.ExecuteNonQuery(conn, "DELETE FROM VeltaLiaProjects WHERE ProjectId = ?", intProjectId)
        End Try
    End Sub

    <Fact>
    Public Sub CloudFunction_ForAFileTheServerLacks_FailsAsAServiceError()
        ' Record.Exception returns the thrown exception, or Nothing if none was thrown.
        ' Assert.IsType then requires exactly VeltaLiaStudioServiceException, not a subclass.
        Dim ex As Exception = Record.Exception(Sub() Call New VeltaLiaStudioAutomationHelper(New VeltaLiaLaunchCommands With {
            .CloudFunction = VeltaLiaLaunchCommands.CloudFunctionType.ProcessFileChangeInStudio, .FileId = -18, .FileTempLocation = Path.GetTempFileName()}).ProcessCloudCommand())
        Assert.IsType(Of VeltaLiaStudioServiceException)(ex)
    End Sub
End Class
