Imports Microsoft.Office.Interop

Namespace Aldenor.Office.SwExcel
Public Class Selection

	''' <summary>
	''' Cuts what is selected in the sheet's Excel (to the clipboard).
	''' </summary>
	Shared Sub SelectionCut(xlSheet As Excel.Worksheet)
		Worksheet.GetSelection(xlSheet).Cut()
	End Sub

End Class
End Namespace
