' Drives the comm terminal form against a controller served on a local TCP port. It calls the
' form's private methods by reflection and checks what lands in a copy of the collection template
' database. In most tests OpenTerminal points Settings.ini at the controller's port, copies the
' template to a .blk and shows the form. A timer then closes every other form and records its
' caption, so a dialog fails the test instead of blocking it. Dispose stops the timer and hides
' the form. Further tests cover the documenter, drone task insertion and the VT100 list view.
Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Applications.Pm
Imports Aldenor.Data
Imports Aldenor.IO
Imports Xunit

''' <summary>
''' The comm terminal against the stand-in controller (stubs/Nw8000Controller), reached through the
''' terminal's port by the Settings.ini [Comm] TcpAddress setting.
''' </summary>
Public Class CommTerminalTests
    Implements IDisposable

    ''' <summary>
    ''' The template copy, Settings.ini and the .blk files all sit in the folder of the test
    ''' assembly.
    ''' </summary>
    Private ReadOnly mvarAppPath As String = System.IO.Path.GetDirectoryName(GetType(CommTerminalTests).Assembly.Location)
    Private ReadOnly mvarDialogs As New List(Of String)
    ''' <summary>
    ''' xUnit creates a new class instance per test, so each test gets its own timer and dialog
    ''' list.
    ''' </summary>
    Private ReadOnly mvarGuard As New Timer With {.Interval = 500}
    Private mvarTerminal As frmCommTerminal

    Private Function OpenTerminal(ByVal intPort As Integer, ByVal strBlk As String) As frmCommTerminal
        SwFile.ApplicationPathSet(mvarAppPath)
        ' The port returned by Listen goes into the TcpAddress setting. It is written before the
        ' form is created and shown.
        System.IO.File.WriteAllText(System.IO.Path.Combine(mvarAppPath, "Settings.ini"), "[Comm]" & vbCrLf & "TcpAddress=127.0.0.1:" & intPort & vbCrLf)
        ' The copy overwrites any earlier file, so each run starts from the unchanged template.
        System.IO.File.Copy(System.IO.Path.Combine(mvarAppPath, "Resources", "PM Comm Utility Collection Template.mdb"), strBlk, True)
        mvarTerminal = New frmCommTerminal
        mvarTerminal.Show()
        ' SaveFileFullPath points the form at the .blk that Query reads afterwards.
        mvarTerminal.SaveFileFullPath = strBlk
        ' A message box would wait for a click: it is closed and its caption kept, so the test fails.
        AddHandler mvarGuard.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                           ' The terminal itself is skipped, so any other open
                                           ' form counts as a dialog.
                                           If Not TypeOf f Is frmCommTerminal Then
                                               mvarDialogs.Add(f.Text)
                                               f.Close()
                                           End If
                                       Next
                                   End Sub
        mvarGuard.Start()
        Return mvarTerminal
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mvarGuard.Stop()
        If mvarTerminal IsNot Nothing Then mvarTerminal.Hide()
    End Sub

    ''' <summary>
    ''' The method is matched by the runtime types of the arguments, so a Nothing argument would
    ''' throw at GetType.
    ''' </summary>
    Private Shared Function Invoke(ByVal frm As frmCommTerminal, ByVal strMethod As String, ParamArray args() As Object) As Object
        Dim types() As Type = args.Select(Function(o) o.GetType).ToArray
        Return GetType(frmCommTerminal).GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, types, Nothing).Invoke(frm, args)
    End Function

    Private Shared Function Query(ByVal strBlk As String, ByVal strSql As String) As DataTable
        ' Opens the .blk through the Access OLE DB provider, and any query error fails the test at
        ' once.
        Dim dbc As New SwDbConnection(SwDbNetProvider.AccessOleDb, "")
        Dim strError As String = String.Empty
        dbc.FileName = strBlk
        Dim dt As DataTable = dbc.ExecuteDataTable(strSql, strError)
        Assert.Equal("", strError)
        Return dt
    End Function

    <Fact>
    Public Sub GetBlockList_LogsInAndWritesTheBlockListIntoTheBlkFile()
        Dim controller As New Nw8000Controller.Nw8000Controller
        Dim strBlk As String = System.IO.Path.Combine(mvarAppPath, "BlockList.blk")
        ' Listen(0) lets the controller pick a free port and returns it.
        Dim frm As frmCommTerminal = OpenTerminal(controller.Listen(0), strBlk)

        ' On success GetBlockList returns the log info, which is checked through IsValid with
        ' ErrorMessage as the failure text.
        Dim logInfo As PmAsdBlockLogInfo = CType(Invoke(frm, "GetBlockList"), PmAsdBlockLogInfo)
        controller.Stop()

        Assert.Empty(mvarDialogs)
        Assert.True(logInfo.IsValid, logInfo.ErrorMessage)
        Dim dtBlocks As DataTable = Query(strBlk, "SELECT BlockID, BlockType, BlockName FROM Blocks ORDER BY BlockID")
        Assert.Equal({"1 AI:OAT", "2 AI:RAT", "3 DO:FAN1", "4 LABEL:VEO01"},
                     dtBlocks.Rows.Cast(Of DataRow).Select(Function(dr) dr("BlockID").ToString & " " & dr("BlockType").ToString & ":" & dr("BlockName").ToString).ToArray)
        Dim drParameters As DataRow = Query(strBlk, "SELECT DeviceType, DeviceNumber, NetworkName FROM [Parameters]").Rows(0)
        ' The Parameters row must name device type GCM, number 1, on network NET1.
        Assert.Equal("GCM 1 NET1", drParameters("DeviceType").ToString & " " & drParameters("DeviceNumber").ToString & " " & drParameters("NetworkName").ToString)
    End Sub

    <Fact>
    Public Sub GetBlockData_WritesTheAttributesOfTheBlocksReadAndMarksThemComplete()
        Dim controller As New Nw8000Controller.Nw8000Controller
        Dim strBlk As String = System.IO.Path.Combine(mvarAppPath, "BlockData.blk")
        Dim frm As frmCommTerminal = OpenTerminal(controller.Listen(0), strBlk)
        ' GetBlockData needs the block list first. That result is kept in BlockLogInfo and then
        ' passed back as the argument.
        frm.BlockLogInfo = CType(Invoke(frm, "GetBlockList"), PmAsdBlockLogInfo)
        ' With only LABEL blocks read, every expected attribute belongs to block 4, LABEL:VEO01.
        frm.AdminCollectOnlyLabelBlocks = True

        Dim strError As String = CStr(Invoke(frm, "GetBlockData", frm.BlockLogInfo))
        controller.Stop()

        Assert.Empty(mvarDialogs)
        Assert.Equal("", strError)
        Assert.True(frm.IsBlocksComplete)
        Dim dtAttributes As DataTable = Query(strBlk, "SELECT BlockID, AttributeName, AttributeValue FROM BlockAttributes ORDER BY AttributeName")
        Assert.Equal({"4 CHLVL=2", "4 TITLE=VEO GROUP 1", "4 VWLVL=1"},
                     dtAttributes.Rows.Cast(Of DataRow).Select(Function(dr) dr("BlockID").ToString & " " & dr("AttributeName").ToString & "=" & dr("AttributeValue").ToString).ToArray)
        ' Only the one block that was read is marked complete.
        Assert.Equal(1, Query(strBlk, "SELECT BlockID FROM Blocks WHERE IsComplete").Rows.Count)
    End Sub

    ' The last attribute's TITLE wraps onto a line of its own, which is not an attribute line.
    <Fact>
    Public Sub GetBlockData_JoinsAWrappedTitleOnTheLastAttributeLine()
        Dim controller As New Nw8000Controller.Nw8000Controller
        ' The CRLF inside the TITLE value is what sends WEST WING on a line of its own.
        controller.Blocks("LABEL:VEO01") = {"VWLVL=1", "CHLVL=2", "TITLE=VEO GROUP 1" & vbCrLf & "WEST WING"}
        Dim frm As frmCommTerminal = OpenTerminal(controller.Listen(0), System.IO.Path.Combine(mvarAppPath, "WrappedTitle.blk"))
        frm.BlockLogInfo = CType(Invoke(frm, "GetBlockList"), PmAsdBlockLogInfo)
        frm.AdminCollectOnlyLabelBlocks = True

        Dim strError As String = CStr(Invoke(frm, "GetBlockData", frm.BlockLogInfo))
        controller.Stop()

        Assert.Equal("", strError)
        Dim dtAttributes As DataTable = Query(System.IO.Path.Combine(mvarAppPath, "WrappedTitle.blk"), "SELECT AttributeValue FROM BlockAttributes WHERE AttributeName = 'TITLE'")
        ' The two pieces are joined with no space between them.
        Assert.Equal("VEO GROUP 1WEST WING", dtAttributes.Rows(0)(0).ToString)
    End Sub

    <Fact>
    Public Sub GetBlockList_WithAWrongPasswordStopsWithAMessageAndWritesNothing()
        ' The controller expects the password OTHER, so the terminal's login fails.
        Dim controller As New Nw8000Controller.Nw8000Controller With {.Password = "OTHER"}
        Dim strBlk As String = System.IO.Path.Combine(mvarAppPath, "WrongPassword.blk")
        Dim frm As frmCommTerminal = OpenTerminal(controller.Listen(0), strBlk)

        Dim logInfo As Object = Invoke(frm, "GetBlockList")
        controller.Stop()

        Assert.Null(logInfo)
        ' Exactly one dialog, the failure message, is caught and closed by the timer.
        Assert.Single(mvarDialogs)
        ' Nothing may reach the Blocks table after the failed login.
        Assert.Equal(0, Query(strBlk, "SELECT BlockID FROM Blocks").Rows.Count)
    End Sub

    <Fact>
    Public Sub LogOff_LogsInAndLeavesTheControllerLoggedOff()
        Dim controller As New Nw8000Controller.Nw8000Controller
        Dim frm As frmCommTerminal = OpenTerminal(controller.Listen(0), System.IO.Path.Combine(mvarAppPath, "LogOff.blk"))

        ' The click handler is invoked directly with a plain object as sender, and the terminal
        ' state must end at LoggedOff.
        Invoke(frm, "btnLogOff_Click", New Object, EventArgs.Empty)
        controller.Stop()

        Assert.Empty(mvarDialogs)
        Assert.Equal(frmCommTerminal.TerminalStateValue.LoggedOff, frm.TerminalState)
    End Sub

    <Fact>
    Public Sub MzPemDocumenter_WithoutAStatusTextBoxSavesTheDocument()
        SwFile.ApplicationPathSet(mvarAppPath)
        Dim strBlk As String = System.IO.Path.Combine(mvarAppPath, "Documenter.blk")
        System.IO.File.Copy(System.IO.Path.Combine(mvarAppPath, "Resources", "PM Comm Utility Collection Template.mdb"), strBlk, True)
        ' A .blk the block manager has brought to its current version once already (SQLite takes no ALTER of two columns).
        Dim dbc As New SwDbConnection(SwDbNetProvider.AccessOleDb, "") With {.FileName = strBlk}
        dbc.ExecuteNonQuery("CREATE TABLE Constants (QtDbVersionNumber int); INSERT INTO Constants (QtDbVersionNumber) VALUES (1005)")
        System.IO.File.WriteAllText(System.IO.Path.Combine(mvarAppPath, "Resources", "Gcm_Converter.vss"), "<VisioDocument />")
        ' No status text box is given, only the two progress bars, and the index page is turned
        ' off.
        Dim params As New Aldenor.Qt.PmToBeMoved.PmAsdBlockDocumenterParameters With {.DatabaseFileName = strBlk, .FileType = Aldenor.Qt.PmToBeMoved.PmConstants.CustomerOrderFileType.GcmBlk,
            .OutputVisioFileName = System.IO.Path.Combine(mvarAppPath, "Documenter.vsd"), .AddIndexPage = False, .PbPages = New ProgressBar, .PbBlocks = New ProgressBar}
        ' Removing output left from an earlier run lets the Exists check prove this call wrote the
        ' file.
        System.IO.File.Delete(params.OutputVisioFileName)
        ' No terminal is shown in this test, so this handler closes every open form the documenter
        ' may raise.
        AddHandler mvarGuard.Tick, Sub()
                                       For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                           mvarDialogs.Add(f.Text)
                                           f.Close()
                                       Next
                                   End Sub
        mvarGuard.Start()

        MzPemDocumenter.CreateDocument(params)

        Assert.Empty(mvarDialogs)
        Assert.True(System.IO.File.Exists(params.OutputVisioFileName))
    End Sub

    <Fact>
    Public Sub PmDroneTask_InsertIntoDatabaseTakesTheKeyOfItsOwnRow()
        Dim strFile As String = System.IO.Path.Combine(mvarAppPath, "DroneTasks.mdb")
        Dim dbc As New SwDbConnection(strFile)
        Assert.Equal("", dbc.CreateNew())
        dbc.ExecuteNonQuery("CREATE TABLE DroneTasks (TaskID AUTOINCREMENT, TaskCycleType INT, TaskName INT, TaskStatus INT, DatePosted DATETIME, DateAssigned DATETIME, DateCompleted DATETIME, TaskParamInteger1 INT, TaskParamInteger2 INT, TaskParamInteger3 INT, TaskParamString1 VARCHAR(50), TaskParamString2 VARCHAR(50), TaskParamString3 VARCHAR(50), TaskParamDouble1 FLOAT, TaskParamDouble2 FLOAT, TaskParamDouble3 FLOAT, TaskParamDate1 DATETIME, TaskUserFullName VARCHAR(50), TaskCompany VARCHAR(50))")
        ' Another drone posts a task while this one is inserted: a trigger adds its row before the key is read.
        dbc.ExecuteNonQuery("CREATE TRIGGER OtherDrone AFTER INSERT ON DroneTasks WHEN NEW.TaskName = 102 BEGIN INSERT INTO DroneTasks (TaskName) VALUES (103); END")
        ' The assertion below expects this task to be stored with TaskName 102, the value the
        ' trigger reacts to.
        Dim task As New PmDroneTask With {.TaskName = Aldenor.Qt.PmToBeMoved.PmConstants.DroneTaskNames.AnalyzeSourceFile}
        Dim strError As String = String.Empty
        Dim cmd As SwDbCommand = dbc.Open(strError)

        ' TaskID must be read as the key of the row just inserted, not the row with TaskName 103
        ' that the trigger added afterwards.
        Assert.Equal("", task.InsertIntoDatabase(cmd, "DroneTasks"))
        cmd.CloseConnection()

        Assert.Equal({"102"}, QueryRows(strFile, "SELECT TaskName FROM DroneTasks WHERE TaskID = " & task.TaskID))
    End Sub

    <Fact>
    Public Sub Vt100ListView_AppliesCursorAndEraseCodes()
        Dim lv As New Vt100ListView
        lv.Initialize()

        lv.WriteBytes("OLD LINE" & vbCrLf & "SECOND" & ChrW(27) & "[2J" & ChrW(27) & "[H" & "TITLE" & vbCrLf & "ABCDEF" & ChrW(27) & "[3D" & ChrW(27) & "[K" & "X" & ChrW(27) & "[4;3H" & "VALUE")

        Assert.Equal({"TITLE", "ABCX", "", "VALUE"}, {lv.GetLine(1), lv.GetLine(2), lv.GetLine(3), lv.GetLine(4)})
        ' Cursor positions are zero-based: row 4 is index 3, and column 3 is index 2 plus the five
        ' characters of VALUE, giving 7.
        Assert.Equal(3, lv.CursorRow)
        Assert.Equal(7, lv.CursorColumn)
    End Sub

End Class
