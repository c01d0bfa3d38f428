' Gathers the options, Office application references, callbacks and result holders for a report
' run into one object that is passed around, including to the Word and Excel hooks. Output paths
' and the save, show and print switches are public fields with defaults, so a caller sets only
' what differs. Temporary output paths sit in a nested Temp object, apart from the Output lists.
' The event is raised only through RaiseAfterLocalDatabaseQueryExecuted.
Imports System.Drawing.Printing
Imports System.Windows.Forms

Imports Aldenor.Bde
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Reports
Imports Aldenor.Types
Imports Aldenor.Win

Imports Aldenor.Office.DseReports


Namespace Aldenor.Reports

	Public Class SwReportParameters
		Public TempSaveAsPath As String = String.Empty
		Public OutputPath As String = String.Empty
		Public WordSaveAsPath As String = String.Empty
		Public ExcelSaveAsPath As String = String.Empty
		Public CsvSaveAsPath As String = String.Empty
		Public DefaultFileName As String = String.Empty
		Public RunReportsSeparatelyPerDrawing As Boolean = False
		Public SaveDocument As Boolean = False
		Public ShowDocument As Boolean = False
		Public SaveAsPdf As Boolean = False
		Public ShowPdf As Boolean = False
		Public SaveToCSV As Boolean = False

		Public PrintImmediately As Boolean = False
		Public AllowDetailGenerationV2 As Boolean = False
		Public ReplaceTagsWithDocVariables As Boolean = False
		Public SaveMultipleReportsIndividually As Boolean = False
		Public IsWorkbookReport As Boolean = False

		Public UpdateCalculations As Boolean = True

		''' <summary>
		''' ShutdownWord and ShutdownExcel default to True, UseFlexcel defaults to True and
		''' UseFlexword to False.
		''' </summary>
		Public WordApplication As Microsoft.Office.Interop.Word.Application = Nothing
		Public ShutdownWord As Boolean = True
		Public UseFlexword As Boolean = False
		Public ExcelApplication As Microsoft.Office.Interop.Excel.Application = Nothing
		Public ShutdownExcel As Boolean = True
		Public UseFlexcel As Boolean = True

		Public ExcludeMacrosFromOutputFlexcelReport As Boolean = False

		Public ReportsToRun As New List(Of String)
		Public MailMergeParameters As New SwParameterCollection
		Public DocVariableMappings As New SwParameterCollection

		Public ShowProgressForm As Boolean = True
		Public ProgressForm As SwDseProgressForm = Nothing
		Public ProgressForm5 As SwDseProgressForm5 = Nothing

		Public ShowSuccessMessage As Boolean = True
		Public Tag As Object

		''' <summary>
		''' Both Word hooks share this signature; a hook reports failure through the ByRef strError,
		''' not through a return value.
		''' </summary>
		Delegate Sub WordCallbackDelegate(ByVal doc As Microsoft.Office.Interop.Word.Document, ByVal [params] As SwReportParameters, ByRef strError As String)
		Public WordCallbackBeforeProcessTags As WordCallbackDelegate = Nothing
		Public WordCallbackAfterProcessTags As WordCallbackDelegate = Nothing

		Enum ExcelCallbackTypes
			Unknown = 0
			TemplateLoaded = 1
		End Enum

		''' <summary>
		''' ExcelCallBackType is a separate field that a hook can read; TemplateLoaded is the only
		''' value besides Unknown.
		''' </summary>
		Delegate Sub ExcelCallbackDelegate(ByVal xls As Microsoft.Office.Interop.Excel.Worksheet, ByVal [params] As SwReportParameters, ByRef strError As String)
		Public ExcelCallbackDuringProcessing As ExcelCallbackDelegate = Nothing

		Event AfterLocalDatabaseQueryExecuted(ByVal sender As Object, ByVal e As SwReportsAfterLocalDatabaseQueryExecutedEventArgs)

		Public OutputWordDoc As Microsoft.Office.Interop.Word.Document = Nothing
		Public OutputWorkbook As Microsoft.Office.Interop.Excel.Workbook = Nothing
		Public OutputPdfFilePaths As New List(Of String)
		Public OutputWordFilePaths As New List(Of String)
		Public OutputExcelFilePaths As New List(Of String)
		Public OutputCSVFilePaths As New List(Of String)
		Public IsCancelled As Boolean = False


		Public ParentUct As SwReportsUct5

		Public PrintDlg As PrintDialog = Nothing


		''' <summary>
		''' Four lists that mirror the Output path lists, kept under Temp so temporary paths stay
		''' separate from them.
		''' </summary>
		Class TempParameters
			Public ListTempExcelOutputPaths As New List(Of String)
			Public ListTempPdfOutputPaths As New List(Of String)
			Public ListTempWordOutputPaths As New List(Of String)
			Public ListTempCSVOutputPaths As New List(Of String)
		End Class

		Public Temp As New TempParameters
		Public ExcelCallBackType As ExcelCallbackTypes = ExcelCallbackTypes.Unknown

		''' <summary>
		''' The temporary save path is the only value required at construction; every other option
		''' keeps its field default.
		''' </summary>
		Public Sub New(ByVal strTempSaveAsPath As String)
			TempSaveAsPath = strTempSaveAsPath
		End Sub

		''' <summary>
		''' Lets code outside the class fire the event, since Visual Basic allows RaiseEvent only in
		''' the declaring class; the sender is always this parameters object.
		''' </summary>
		Public Sub RaiseAfterLocalDatabaseQueryExecuted(ByVal e As SwReportsAfterLocalDatabaseQueryExecutedEventArgs)
			RaiseEvent AfterLocalDatabaseQueryExecuted(Me, e)
		End Sub

	End Class

End Namespace
