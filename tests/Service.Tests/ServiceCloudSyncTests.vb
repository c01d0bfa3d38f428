Imports System.IO
Imports System.Xml.Serialization
Imports Aldenor.Qt
Imports Box
Imports Xunit

Partial Public Class ServiceJobsTests
    ''' <summary>
    ''' One pass of the cloud share processor: a new share of a Studio file reaches
    ''' the Box folder through the Studio's AddNewStudioFile, and a cloud edit of a synced share reaches the Studio's server
    ''' file and its VeltaLiaFiles row through ProcessFileChangeInCloud (the service runs the Studio for each, on the
    ''' company's database).
    ''' </summary>
    <Fact>
    Public Sub CloudShareSync_StudioFileReachesBox_CloudEditReachesStudio()
        Dim settings As New VeltaLiaServiceSettings With {.CloudShareProcessorEnabled = True}
        settings.CloudConnectionSettingsList.Add(New VeltaLiaCompanyConnectionInfo With {.CustomerAccountNumber = 1, .ConnectionString = ServerDb})
        Using run As New ServiceRun(settings, False)
            Dim strNode As String = Directory.CreateDirectory(Path.Combine(run.Server, "Projects", "P1", "File System", "Job {7}")).FullName
            File.WriteAllText(Path.Combine(strNode, "spec.txt"), "studio spec")
            File.WriteAllText(Path.Combine(strNode, "plan.txt"), "studio plan")
            Sql("INSERT INTO VeltaLiaFiles (FileId, NodeId, ProjectId, FileName, VersionNumber) VALUES (?, ?, ?, ?, ?)", 1, 7, 1, "spec.txt", 1)
            Sql("INSERT INTO VeltaLiaFiles (FileId, NodeId, ProjectId, FileName, VersionNumber) VALUES (?, ?, ?, ?, ?)", 2, 7, 1, "plan.txt", 1)
            Dim strBox As String = Path.Combine(run.Root, "data", "Aldenor Studio", "Box")
            File.WriteAllText(Path.Combine(Directory.CreateDirectory(Path.Combine(strBox, "files", "2")).FullName, "plan.txt"), "cloud plan!")
            Using writer As New StreamWriter(Path.Combine(strBox, "shares.xml"))
                Call New XmlSerializer(GetType(List(Of BoxShare))).Serialize(writer, New List(Of BoxShare) From {
                    New BoxShare With {.ShareId = 1, .FileId = 1, .NodeId = 7, .ProjectId = 1, .FileName = "spec.txt", .SharedBy = 1, .UpdatedBy = 1},
                    New BoxShare With {.ShareId = 2, .FileId = 2, .NodeId = 7, .ProjectId = 1, .FileName = "plan.txt", .SharedBy = 1, .UpdatedBy = 3,
                                       .CreatedInCloud = True, .StudioVersionNumber = 1, .LastSyncUtc = Date.UtcNow.AddHours(-1)}})
            End Using
            ' The Studio works on the company's database that the launch file names, not on the one in the server's site.ini.
            File.WriteAllText(Path.Combine(run.Server, "site.ini"), "[Database]" & vbLf & "ConnectionString=Data Source=127.0.0.1;Initial Catalog=aldenornone24;Integrated Security=True" & vbLf)
            run.Start()
            Dim strCloudSpec As String = Path.Combine(strBox, "files", "1", "spec.txt")
            Dim fnRow = Function() String.Join(" ", Query("SELECT VersionNumber, FileSize, UpdatedBy FROM VeltaLiaFiles WHERE FileId = 2").Rows(0).ItemArray)
            Assert.True(ServiceTests.WaitFor(120, Function() File.Exists(strCloudSpec) AndAlso fnRow() = "2 11 3"), "Not synced: " & fnRow() & "; mails: " & String.Join(vbLf, run.Sink.Mails))
            Assert.Equal("studio spec", File.ReadAllText(strCloudSpec))
            Assert.Equal("cloud plan!", File.ReadAllText(Path.Combine(strNode, "plan.txt")))
            Assert.Empty(run.Sink.Mails)
        End Using
    End Sub
End Class
