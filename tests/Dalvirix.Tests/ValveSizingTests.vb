Imports System.IO
Imports System.Windows.Forms
Imports Aldenor.Dalvirix
Imports Aldenor.Data
Imports Aldenor.IO
Imports Xunit

Public Class ValveSizingTests

    ' Builds the parts database from the program's script and the globals the program starts with (AM, English, US culture).
    Private Shared Sub CreateGlobals()
        Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.GetCultureInfo("en-US")
        Dim strFolder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim strDatabase As String = Path.Combine(strFolder, "Resources", "Dalvirix.mdb")
        File.Delete(strDatabase)
        Dim psi As New ProcessStartInfo("sqlite3", """" & strDatabase & """") With {.UseShellExecute = False, .RedirectStandardInput = True}
        Using p As Process = Process.Start(psi)
            p.StandardInput.Write(File.ReadAllText(Path.Combine(strFolder, "Resources", "Dalvirix_Original.sql")))
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
        File.WriteAllText(Path.Combine(strFolder, "Dalvirix PSST.ini"), "[Locale]" & vbCrLf & "Region=AM" & vbCrLf & "Language=EN" & vbCrLf)
        SwFile.ApplicationPathSet(strFolder)
        DalvirixGlobals.Current = New DalvirixGlobals(DalvirixGlobals.ApplicationLocale.Windows, False, "Dalvirix PSST.ini", New SwDbConnection(strDatabase))
    End Sub

    <Fact>
    Public Sub WaterFlowAndPressureDropSizeAValveForTheSchedule()
        CreateGlobals()
        Using frm As New frmValveSizer
            frm.Initialize()
            frm.Show()
            Application.DoEvents()
            Dim selector As uctWaterAssemblyPartSelection = frm.WaterAssemblyPartSelector

            ' 10 GPM at 4 psi needs Cv 10 / sqrt(4) = 5; the selector works it out once typing pauses.
            selector.Flow = 10
            selector.DifferentialPressure = 4
            Dim dtmUntil As Date = Now.AddSeconds(10)
            Do While selector.CvKvs = 0 AndAlso Now < dtmUntil
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            Loop
            Assert.Equal(5.0, selector.CvKvs, 6)

            ' The "About" band keeps water valves with Cv from 5 / 1.7 to 5 * 1.7.
            Dim listOffered As New List(Of String)
            For Each drv As DataRowView In selector.Valves.ValveDataView
                listOffered.Add(drv("MfgPartNumber").ToString())
            Next
            listOffered.Sort()
            Assert.Equal(New String() {"B217", "B220", "B225", "G220S", "G225S"}, listOffered.ToArray())

            ' Choosing the 3/4" ball valve in the grid lists its actuators; the first goes on the water schedule.
            Dim dgvValves As DataGridView = CType(selector.Controls.Find("dgvValves", True)(0), DataGridView)
            For Each dgvRow As DataGridViewRow In dgvValves.Rows
                For Each dgvCell As DataGridViewCell In dgvRow.Cells
                    If Convert.ToString(dgvCell.Value) = "B220" Then dgvValves.CurrentCell = dgvCell
                Next
            Next
            Application.DoEvents()
            Assert.Equal("B220", selector.SelectedValveMfgPartNumber)
            selector.ScheduleManager.AddWaterValveToSchedule(selector)

            Dim listRows As List(Of DataRow) = selector.ScheduleManager.GetDataRows(ScheduleTableName.Water)
            Assert.Single(listRows)
            Assert.Equal("B220", listRows(0)("ValveMfgPartNumber").ToString())
            Assert.Equal("B220+LF24-SR-P1", listRows(0)("RowMfgPartNumber").ToString())
            Assert.Equal(380.0, New ScheduleRow(listRows(0)).NetPrice)
            Assert.True(DalvirixGlobals.Current.ProjectIsDirty)
        End Using
    End Sub

    <Fact>
    Public Sub SteamAndZeroInputsGiveTheirOwnCv()
        CreateGlobals()
        ' AM steam, modulating: inlet 10 psi drops 8 to an outlet of 16.7 psia, so 100 lb/h needs about 2.88.
        Assert.Equal(2.884, DalvirixCalculations.CalculateKvCv(ValveApplicationMode.Steam, 100, 10, 0, ActuatorControl.Modulating), 3)
        Assert.Equal(0.0, DalvirixCalculations.CalculateKvCv(ValveApplicationMode.Water, 10, 0, 0, ActuatorControl.Unknown))
    End Sub

    ' The European steam Kv takes kg/h, the American steam Cv lb/h.
    <Fact>
    Public Sub SteamFlowUnitsFollowTheRegion()
        CreateGlobals()
        Using frm As New frmValveSizer
            frm.Initialize()
            frm.Show()
            Dim selector As uctWaterAssemblyPartSelection = frm.WaterAssemblyPartSelector
            Dim lblFlowUnits As Label = CType(selector.Controls.Find("lblFlowUnits", True)(0), Label)
            selector.ApplicationMode = ValveApplicationMode.Steam
            Assert.Equal("lbs/h", lblFlowUnits.Text)
            ' The parts database holds no European valves, so the message that filtering then shows is closed.
            Dim guard As New Timer With {.Interval = 200}
            AddHandler guard.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot frm).ToList.ForEach(Sub(f) f.Close())
            guard.Start()
            DalvirixGlobals.Current.Region = DalvirixRegion.EU
            selector.ConfigureApplicationMode()
            guard.Stop()
            Assert.Equal("kg/h", lblFlowUnits.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AThreeQuarterInchBodyHasTheHalfInchBodyAsItsMinimumPipeSize()
        CreateGlobals()
        Aldenor.Dalvirix.Data.LookUpTableDictionary.LoadLookUpTables(DalvirixGlobals.Current.DalvirixConnection)
        ' Half of 3/4" (value 2) is 3/8", rounded up to the 1/2" body (value 1).
        Assert.Equal(1, DalvirixCalculations.FindMinimumPipeSize(2, DalvirixRegion.AM))
    End Sub

    <Fact>
    Public Sub AnEnumerationWithoutPropertyNameLeavesTheOtherLookUpTablesLoaded()
        CreateGlobals()
        Dim strError As String = String.Empty
        DalvirixGlobals.Current.DalvirixConnection.ExecuteNonQuery("INSERT INTO Enumerations (PropertyName, Value, DefaultDisplayText, ExistsIn) VALUES ('', 1, 'x', 'am')", strError)
        Assert.Equal(String.Empty, strError)
        Aldenor.Dalvirix.Data.LookUpTableDictionary.Reset()
        Aldenor.Dalvirix.Data.LookUpTableDictionary.LoadLookUpTables(DalvirixGlobals.Current.DalvirixConnection)
        Assert.NotNull(Aldenor.Dalvirix.Data.LookUpTableDictionary.LookUpTables)
        Assert.NotNull(Aldenor.Dalvirix.Data.LookUpTableDictionary.FindLookUpTable("ValveBodySize"))
    End Sub

    ' The diagnostic form fills its group grid from the valve table when it is initialized.
    <Fact>
    Public Sub TheDiagnosticFormListsTheValveGroups()
        CreateGlobals()
        Aldenor.Dalvirix.Data.LookUpTableDictionary.LoadLookUpTables(DalvirixGlobals.Current.DalvirixConnection)
        Dim strError As String = String.Empty
        Using frm As New frmDiagnostic
            frm.Initialize(Nothing, New ValveTable(strError))
            Dim dgv As DataGridView = CType(frm.Controls.Find("dgvGroupDisplayTest", True)(0), DataGridView)
            Assert.True(dgv.Columns.Count > 5)
        End Using
    End Sub

    ' A header of the Cv60 grid carries the valve's 60 degree rating, so that is the rating it finds the valve by.
    <Fact>
    Public Sub AHeaderOfTheCv60GridFindsItsValve()
        CreateGlobals()
        Aldenor.Dalvirix.Data.LookUpTableDictionary.LoadLookUpTables(DalvirixGlobals.Current.DalvirixConnection)
        Dim strError As String = String.Empty
        DalvirixGlobals.Current.DalvirixConnection.ExecuteNonQuery("UPDATE ValveBodies SET ValveCvRating60 = 5.2 WHERE MfgPartNumber = 'B220'", strError)
        Dim valves As New ValveTable(strError)
        Dim dt As DataTable = valves.GetValvesByGroup(DalvirixRegion.AM, True, False, True)
        Dim strHeader As String = dt.Columns.Cast(Of DataColumn).Single(Function(c) c.ColumnName.StartsWith("Cv = 5.2")).ColumnName
        Assert.Equal("B220", valves.GetValvesFromHeaderText(strHeader, "B2-NPT-SS", True).Single()("MfgPartNumber").ToString())
    End Sub

End Class
