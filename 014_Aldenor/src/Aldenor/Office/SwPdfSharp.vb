Namespace Aldenor.Office

	Public Class SwPdfSharp

		''' <summary>
		''' Opens a PDF for copying its pages into another document; on failure strError is set and Nothing returned.
		''' </summary>
		Public Shared Function OpenDocument(ByVal strFullPath As String, ByRef strError As String) As PdfSharp.Pdf.PdfDocument
			Try
				Return PdfSharp.Pdf.IO.PdfReader.Open(strFullPath, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
			Catch ex As Exception
				strError = "Unable to open PDF '" & strFullPath & "': " & ex.Message
				Return Nothing
			End Try
		End Function

	End Class

End Namespace
