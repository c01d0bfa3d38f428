' Builds the "Monitor Screens" input sheet. The signal system manager rebuilds and sorts its
' monitor screen list, and one row is written per screen. Each row holds the screen's generate
' settings, file-manager details, and a note explaining when its SSF file is missing or the screen
' is a sample or not yet imported. Like the setpoints sheet, it opens through
' PreGenerateInputSheet and finishes through PostGenerateInputSheet.
Imports Excel = Microsoft.Office.Interop.Excel

Imports Aldenor.Data
Imports Aldenor.Office.SwExcel
Imports Aldenor.Office.SwExcel.ManualReports
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Signal
Imports Aldenor.Qt.Node.Screens
Imports Aldenor.Qt.Types
Imports Aldenor.Types

Namespace Compiler
	Partial Public Class VeltaLiaCompilerAsdGcmToUnc
		Partial Public Class Signal
			''' <summary>
			''' Returns an error message, or String.Empty on success or skip;
			''' boolInputSheetGenerated is set True only at the end.
			''' </summary>
			Public Shared Function GenerateSignalMonitorScreensInputSheet(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal qtSignal As VeltaLiaSignalSystemNode, ByVal strFileName As String, ByVal boolOverwriteExisting As Boolean, ByRef boolInputSheetGenerated As Boolean) As String
				Dim boolSkip As Boolean
				Dim strResult As String = String.Empty

				boolInputSheetGenerated = False

				'Add Column Headings
				Dim cols As New ColumnDefinitionList
				cols.Add(New ColumnDefinition("SignalMonitorFileName", "L"))
				cols.Add(New ColumnDefinition("GenerateScreen"))
				cols.Add(New ColumnDefinition("GenerateScreenName"))
				cols.Add(New ColumnDefinition("GenerateToUncName", , , 35, True))
				cols.Add(New ColumnDefinition("GxTextFontSize", , , 35, True))
				cols.Add(New ColumnDefinition("IsInFileManager"))
				cols.Add(New ColumnDefinition("FileManagerDescription", "L"))
				cols.Add(New ColumnDefinition("SsfFileFound"))
				cols.Add(New ColumnDefinition("Exception", "L"))

				Dim y As New VeltaLiaCompilerInputSheet
				Dim wksInp As Excel.Worksheet
				wksInp = y.PreGenerateInputSheet(qtSignal, strFileName, cols, boolOverwriteExisting, boolSkip, strResult)
				' An error aborts with its message. A skip returns empty and leaves the flag
				' False.
				If strResult <> String.Empty Then
					Return strResult
				ElseIf boolSkip Then
					Return String.Empty
				End If


				Dim wb As Excel.Workbook

				wb = Worksheet.GetWorksheetParent(wksInp)

				Dim mgr As VeltaLiaSignalSystemManager = qtSignal.SignalSystemManager

				' The list must be built and sorted before iteration, because MonitorScreens is
				' read directly afterwards and its order is the row order.
				mgr.BuildMonitorScreenList(False)

				Dim intRow As Integer = 1

				mgr.MonitorScreens.SortByGenerateAndGenerateName()

				Dim m As VeltaLiaSignalMonitorScreen
				Dim strException As String
				For Each m In mgr.MonitorScreens

					' Incremented before writing, so the first screen lands on row 2.
					intRow += 1

					strException = String.Empty

					' A missing SSF file takes precedence. Only when the file exists does a
					' missing QtScreen yield the sample or not-imported text.
					If Not m.SsfFileFound Then
						strException = "SSF File not found in Signal Backup's MONITOR folder"

					ElseIf m.QtScreen Is Nothing Then
						If m.IsSampleScreen Then
							strException = "Sample SIGNAL Screen was ignored"
						Else
							strException = "Monitor Screen not yet imported"
						End If

					End If

					' Positions match the nine headings. The font size is left blank when it is
					' zero or negative.
					Dim data() As String = {m.SignalMonitorFileName, _
								 SwString.IIf(m.GenerateScreen, "X", ""), _
								 m.GenerateScreenName, _
								 m.GenerateToUncName, _
								 SwString.IIf(m.GxTextFontSize > 0, m.GxTextFontSize.ToString, ""), _
								 SwString.IIf(m.IsInFileManager, "X", ""), _
								 m.FileManagerDescription, _
								 SwString.IIf(m.SsfFileFound, "X", ""), _
								 strException _
									}
					Cell.SetCellRowValues(wksInp, intRow, 1, data)

				Next

				CType(wksInp, Excel._Worksheet).Select()

				' Passes the last row written; it stays 1 when the list is empty.
				strResult = y.PostGenerateInputSheet("Monitor Screens", intRow)
				If strResult <> String.Empty Then
					Return strResult
				End If

				boolInputSheetGenerated = True
				Return String.Empty

			End Function
		End Class
	End Class
End Namespace
