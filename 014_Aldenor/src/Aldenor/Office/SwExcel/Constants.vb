Namespace Aldenor.Office.SwExcel
''' <summary>
''' Excel constant values (XlConstants).
''' </summary>
Public Class Constants
	Public Const xlCenter As Integer = -4108
	Public Const xlToRight As Integer = -4161
End Class
End Namespace
