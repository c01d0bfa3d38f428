' Holds screen records for a report. Each PmScreen comes either from a screen node, marked as
' SignalMonitorFile, or from a worksheet row, and PmScreenList gathers them. Loading runs from a
' workbook file name through a SwDbConnection query and appends one PmScreen per returned row.
' GenerateScreenReport writes one Excel row per screen, comparing SwidLive with PmGenSwidGxPage.
' It then leaves Excel open, saves the book, or saves and shuts Excel down. The PmGen fields are
' not read from the worksheet, so they hold their defaults unless set before reporting.
Imports Microsoft.Office.Interop

Namespace PmToBeMoved

    Public Class PmScreen

        Public ScreenName As String = String.Empty
        Public ScreenSource As PmScreenSource = PmScreenSource.Unknown
        Public DisplayOrder As Integer
        Public SystemName As String = String.Empty
        Public Description As String = String.Empty
        Public Selected As Boolean

        Public MonitorFile As Node.Screens.VeltaLiaScreenNode

        Public SwidLive As String = String.Empty

        Public PmGenSwidGxPage As String = String.Empty
        Public PmGenReportNote As String = String.Empty
        Public PmGenReportCode As Compiler.VeltaLiaCompilerReportCodes.VeltaLiaScreenReportCode

        ''' <summary>
        ''' Screens built from a node keep DisplayOrder 0 and empty text in every field except
        ''' ScreenName.
        ''' </summary>
        Public Sub New(ByVal strScreenName As String, ByVal sigMonitorFile As Node.Screens.VeltaLiaScreenNode)
            MyBase.New()

            Me.ScreenName = strScreenName
            Me.MonitorFile = sigMonitorFile

            Me.ScreenSource = PmScreenSource.SignalMonitorFile

        End Sub

        ''' <summary>
        ''' Row-built screens leave ScreenSource at Unknown and MonitorFile at Nothing; Selected is
        ''' read as text and converted by SwBoolean.Parse.
        ''' </summary>
        Public Sub New(ByVal dr As DataRow)
            Me.ScreenName = Data.SwDataRow.GetStringValue(dr, "ScreenName", "", "")
            Me.DisplayOrder = Data.SwDataRow.GetIntegerValue(dr, "DisplayOrder", 0, 0)
            Me.SwidLive = Data.SwDataRow.GetStringValue(dr, "SwidLive", "", "")
            Me.SystemName = Data.SwDataRow.GetStringValue(dr, "SystemName", "", "")
            Me.Description = Data.SwDataRow.GetStringValue(dr, "Description", "", "")
            Me.Selected = Global.Aldenor.Types.SwBoolean.Parse(Data.SwDataRow.GetStringValue(dr, "Selected", "", ""))
        End Sub

    End Class

    Public Class PmScreenList
        Inherits List(Of PmScreen)

        ''' <summary>
        ''' Case-insensitive first match, made by lower-casing both names. Returns Nothing when no
        ''' screen matches, and a Nothing argument fails on ToLower.
        ''' </summary>
        Public Function FindByScreenName(ByVal strScreenName As String) As PmScreen
            With Me
                strScreenName = strScreenName.ToLower

                For Each p As PmScreen In Me
                    If p.ScreenName.ToLower = strScreenName.ToLower Then
                        Return p
                    End If
                Next
            End With

            Return Nothing
        End Function

        ''' <summary>
        ''' Compares DisplayOrder through SwInteger.CompareGood. List.Sort is not stable, so screens
        ''' with equal DisplayOrder may change places.
        ''' </summary>
        Private Class DisplayOrderComparer
            Implements Generic.IComparer(Of PmScreen)

            Public Function Compare(x As PmScreen, y As PmScreen) As Integer Implements Generic.IComparer(Of PmScreen).Compare
                Return Global.Aldenor.Types.SwInteger.CompareGood(x.DisplayOrder, y.DisplayOrder)
            End Function

        End Class

        Public Sub SortByDisplayOrder()

            Me.Sort(New DisplayOrderComparer())
        End Sub

        ''' <summary>
        ''' Opens a connection on the workbook file and returns the error text from the
        ''' connection-based overload.
        ''' </summary>
        Public Function LoadFromDatabase(ByVal strXlsFileName As String, ByVal strXlsWorksheetName As String) As String

            Dim strError As String = String.Empty
            Dim conn As New Data.SwDbConnection(strXlsFileName)

            strError = Me.LoadFromDatabase(conn, strXlsWorksheetName)

            Return strError

        End Function

        Public Function LoadFromDatabase(ByVal conn As Data.SwDbConnection, ByVal strXlsWorksheetName As String) As String
            Dim dt As DataTable
            Dim strError As String = String.Empty

            Dim strSQLSelect As String
            ' Any ']' is stripped so the sheet name cannot close the bracketed table name early,
            ' and '$]' ends it as a worksheet reference. Rows with an empty ScreenName are
            ' dropped, and the rest come back in DisplayOrder.
            strSQLSelect = "SELECT * FROM [" & Replace(strXlsWorksheetName, "]", "") & "$]" _
                & " WHERE ScreenName <> ''" _
                & " ORDER BY DisplayOrder"

            dt = conn.ExecuteDataTable(strSQLSelect, "Screens", strError)

            ' On a failed query, only the error text from ExecuteDataTable is returned and the
            ' list stays unchanged.
            If dt Is Nothing Then
                Return strError
            Else
                strError = LoadFromDatabase(dt)
            End If

            Return strError
        End Function

        ''' <summary>
        ''' Appends without clearing, so loading twice duplicates screens; this overload always
        ''' returns an empty string.
        ''' </summary>
        Public Function LoadFromDatabase(ByVal dt As DataTable) As String

            Dim strError As String = String.Empty

            Dim dr As DataRow
            Dim pmscreen As PmScreen

            For Each dr In dt.Rows
                pmscreen = New PmScreen(dr)
                Me.Add(pmscreen)
            Next

            Return strError
        End Function

        Public Function GenerateScreenReport(ByVal boolMakeVisible As Boolean, ByVal strSaveAsExcelFileName As String, ByVal intMinimumReportCode As Integer, ByVal pbStatus As ProgressBar) As String

            With Me
                Dim strError As String = String.Empty

                Dim xlApp As Excel.Application
                Dim xlBook As Excel.Workbook
                Dim xlSheet As Excel.Worksheet

                ' NewWorkbook gives a sheet, or Nothing with its reason in strError, and that
                ' reason is passed straight back.
                xlSheet = Office.SwExcel.Application.NewWorkbook(strError, Nothing)

                If xlSheet Is Nothing Then
                    Return strError
                End If

                ' The bar's maximum equals Count and it rises by one per screen; DoEvents lets the
                ' form repaint during the slow Excel calls.
                If pbStatus IsNot Nothing Then
                    pbStatus.Value = 0
                    pbStatus.Maximum = Me.Count
                    System.Windows.Forms.Application.DoEvents()
                End If

                Dim arrayHeaders() As String = {"ScreenName", "DisplayOrder", "SystemName", _
                    "SwidLive", "SwidDiff", "PmGenSwidGxPage", "ReportCode", "ReportNote"}
                Office.SwExcel.ManualReports.SetHeadings(xlSheet, 1, 1, arrayHeaders, True)

                Dim intRow As Integer = 2
                Dim strSwidLive As String = String.Empty
                Dim strSwidDiff As String = String.Empty

                For Each pmscreen As Aldenor.Qt.PmToBeMoved.PmScreen In Me

                    If pbStatus IsNot Nothing Then
                        pbStatus.Value += 1
                        System.Windows.Forms.Application.DoEvents()
                    End If

                    Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, 1, pmscreen.ScreenName)
                    Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, 2, pmscreen.DisplayOrder, False)
                    Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, 3, pmscreen.SystemName)
                    Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, 4, pmscreen.SwidLive)
                    ' Column 5 shows "***" whenever the live value differs from the generated
                    ' page, and stays blank when they match.
                    Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, 5, Global.Aldenor.Types.SwString.IIf(pmscreen.SwidLive <> pmscreen.PmGenSwidGxPage, "***", ""))
                    Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, 6, pmscreen.PmGenSwidGxPage)
                    ' The report code enum is written as its integer value.
                    Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, 7, CInt(pmscreen.PmGenReportCode), False)
                    Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, 8, pmscreen.PmGenReportNote)

                    intRow += 1
                Next

                Dim adblWidth() As Double = {-1, -1, -1, _
                    -1, -1, -1, -1, -1}
                Dim arrayFormats() As String = {"L", "C", "C", _
                    "L", "C", "L", "C", "L"}
                Office.SwExcel.ManualReports.SetColumnFormats(xlSheet, 1, adblWidth, arrayFormats)

                Office.SwExcel.ManualReports.SetPageSetup(xlSheet, Excel.XlPageOrientation.xlLandscape)
                xlSheet.PageSetup.CenterFooter = "PM Screen Report"
                ' "&D" is Excel's header and footer code for the current date.
                xlSheet.PageSetup.RightFooter = "&D"

                If boolMakeVisible Then
                    xlSheet.Application.Visible = True
                End If

                ' Saving happens only for a non-empty file name. A failed SaveAs returns its
                ' message at once, leaving the workbook open.
                If strSaveAsExcelFileName <> String.Empty Then
                    xlBook = Office.SwExcel.Worksheet.GetWorksheetParent(xlSheet)
                    Try
                        xlBook.SaveAs(strSaveAsExcelFileName)
                    Catch ex As Exception
                        strError = ex.Message
                        Return strError
                    End Try
                    If Not boolMakeVisible Then
                        ' Alerts are turned off so Close raises no save prompt. The Application is
                        ' captured before Close so it can still be shut down once the workbook is
                        ' gone.
                        xlBook.Application.DisplayAlerts = False
                        xlApp = xlBook.Application
                        xlBook.Close()
                        Office.SwExcel.Application.ShutdownApplication(xlApp)
                    End If
                End If

                Return strError

            End With

        End Function

    End Class

End Namespace
