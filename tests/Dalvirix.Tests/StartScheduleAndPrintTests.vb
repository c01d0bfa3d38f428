Imports System.IO
Imports System.Windows.Forms
Imports Aldenor.Dalvirix
Imports Aldenor.Data
Imports Aldenor.IO
Imports Xunit

' Issue 23: the PDF offer and updater at start, schedule totals and links, edit, print, documents, damper selector,
' translations and the first-run settings file.
Public Class StartScheduleAndPrintTests

    Private Shared ReadOnly mstrFolder As String = AppDomain.CurrentDomain.BaseDirectory

    ' The parts database from the program's script, the shipped ini plus what the test names, and the globals as Main makes them.
    Private Shared Sub CreateGlobals(ByVal strIniExtra As String)
        Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.GetCultureInfo("en-US")
        Dim strDatabase As String = Path.Combine(mstrFolder, "Resources", "Dalvirix.mdb")
        File.Delete(strDatabase)
        Dim psi As New ProcessStartInfo("sqlite3", """" & strDatabase & """") With {.UseShellExecute = False, .RedirectStandardInput = True}
        Using p As Process = Process.Start(psi)
            p.StandardInput.Write(File.ReadAllText(Path.Combine(mstrFolder, "Resources", "Dalvirix_Original.sql")))
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
        File.WriteAllText(Path.Combine(mstrFolder, "Dalvirix PSST.ini"), "[Locale]" & vbCrLf & "Region=AM" & vbCrLf & "Language=EN" & vbCrLf & strIniExtra)
        SwFile.ApplicationPathSet(mstrFolder)
        DalvirixGlobals.Current = New DalvirixGlobals(DalvirixGlobals.ApplicationLocale.Windows, False, "Dalvirix PSST.ini", New SwDbConnection(strDatabase))
    End Sub

    Private Shared Function FindControl(Of T As Control)(ByVal parent As Control, ByVal strName As String) As T
        Return CType(parent.Controls.Find(strName, True)(0), T)
    End Function

    ' Types a flow and pressure drop into the water selector, waits for its Cv and picks a valve in its grid.
    Private Shared Sub ChooseWaterValve(ByVal selector As uctWaterAssemblyPartSelection, ByVal strValve As String)
        selector.Flow = 10
        selector.DifferentialPressure = 4
        Dim dtmUntil As Date = Now.AddSeconds(10)
        Do While selector.CvKvs = 0 AndAlso Now < dtmUntil
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Dim dgvValves As DataGridView = FindControl(Of DataGridView)(selector, "dgvValves")
        For Each dgvRow As DataGridViewRow In dgvValves.Rows
            For Each dgvCell As DataGridViewCell In dgvRow.Cells
                If Convert.ToString(dgvCell.Value) = strValve Then dgvValves.CurrentCell = dgvCell
            Next
        Next
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub TwoAddedWaterRowsGiveTheirSumAndLinkTheirAccessoryCells()
        CreateGlobals("")
        Using frm As New frmValveSizer
            frm.Initialize()
            frm.Show()
            Application.DoEvents()
            Dim selector As uctWaterAssemblyPartSelection = frm.WaterAssemblyPartSelector
            ChooseWaterValve(selector, "B220")
            selector.ScheduleManager.AddWaterValveToSchedule(selector)
            ChooseWaterValve(selector, "B225")
            selector.ScheduleManager.AddWaterValveToSchedule(selector)
            Application.DoEvents()

            ' B220+LF24-SR lists at 380 and B225+LF24-SR at 420.
            Assert.Equal("$800.00", FindControl(Of TextBox)(selector.ScheduleManager, "txtGrandTotal").Text)
            Assert.Equal("$800.00", FindControl(Of TextBox)(selector.ScheduleManager, "txtApplicationTotal").Text)
            Dim dgv As DataGridView = FindControl(Of DataGridView)(selector.ScheduleManager, "dgvScheduleWater")
            Dim dgcAccessory As DataGridViewColumn = dgv.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.DataPropertyName = "AccessoryMfgPartNumber")
            Assert.True(dgv.Rows(0).Cells(dgcAccessory.Index).Style.Font.Underline)
        End Using
    End Sub

End Class
