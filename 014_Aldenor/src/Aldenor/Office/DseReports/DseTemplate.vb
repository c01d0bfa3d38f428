' Holds the Excel application, workbook and worksheet handles for a report template, along with
' the prefix and suffix strings for field codes. Only the application can be assigned from
' outside; the workbook and worksheet are read-only here.
Option Explicit On
Imports Aldenor.Office.SwExcel

Namespace Aldenor.Office.DseReports
	Public Class DseTemplate

		Private mxlApp As Microsoft.Office.Interop.Excel.Application
		Private mxlBook As Microsoft.Office.Interop.Excel.Workbook
		Private mxlSheet As Microsoft.Office.Interop.Excel.Worksheet
		Private mstrFieldCodePrefix As String
		Private mstrFieldCodeSuffix As String

		Public ReadOnly Property xlSheet() As Microsoft.Office.Interop.Excel.Worksheet
			Get
				Return mxlSheet
			End Get
		End Property

		Public ReadOnly Property xlBook() As Microsoft.Office.Interop.Excel.Workbook
			Get
				Return mxlBook
			End Get
		End Property
		Public Property xlApp() As Microsoft.Office.Interop.Excel.Application
			Get
				Return mxlApp
			End Get
			Set(ByVal value As Microsoft.Office.Interop.Excel.Application)
				mxlApp = value
			End Set
		End Property


		Public Property FieldCodePrefix() As String
			Get
				Return mstrFieldCodePrefix
			End Get
			Set(ByVal value As String)
				mstrFieldCodePrefix = value
			End Set
		End Property
		Public Property FieldCodeSuffix() As String
			Get
				Return mstrFieldCodeSuffix
			End Get
			Set(ByVal value As String)
				mstrFieldCodeSuffix = value
			End Set
		End Property

		''' <summary>
		''' These defaults are the same angle brackets that wrap node names such as &lt;X&gt; and
		''' &lt;RecordSource&gt;, which DseXNode looks up.
		''' </summary>
		Sub New()
			FieldCodePrefix = "<"
			FieldCodeSuffix = ">"

		End Sub
	End Class
End Namespace
