' Opens a chosen Visio drawing and walks every shape on its first page. For each shape it writes a
' text report of the name and ID, the User and Prop section rows with their cell formulas, and the
' shape's connections. Visio is quit on both the success path and the error path. Then either the
' error message or the report is shown.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Visio
Imports Aldenor.Office
Imports Aldenor.IO
Imports Aldenor.Types
Namespace Prometheus
Public Class frmWptTest

    Private Sub frmWptTest_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Prefills the file picker with a default drawing, so a scan can run without browsing.
        fnbWptDrawing.FileName = "C:\Sample User\WPT Projects\ScTest1\IAB1.vsd"
    End Sub

    Private Sub btnScanDrawing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScanDrawing.Click
        Dim strErrMsg As String = String.Empty
        Dim strText As New System.Text.StringBuilder
        Dim oVisioApp As New Office.SwVisioApplication
        Dim oDwg As Visio.Document
        Dim oPage As Visio.Page
        ' If opening the drawing or finding its page fails, the message is kept and the jump to
        ' Done skips the shape walk.
        Try
            oDwg = oVisioApp.OpenDrawing(fnbWptDrawing.FileName, 0)
            ' Visio page collections are 1-based, so index 1 is the first page.
            oPage = oDwg.Pages(1)
        Catch ex As Exception
            strErrMsg = ex.Message
            GoTo Done
        End Try

        For Each oShape As Visio.Shape In oPage.Shapes
            strText.Append(oShape.Name & " (ID=" & oShape.ID.ToString & ")" & vbCrLf)
            ' The section is checked before it is read, and its row indexes then run from 0 to
            ' Count - 1.
            If oShape.SectionExists(VisSectionIndices.visSectionUser, 0) Then
                For i As Integer = 0 To oShape.Section(VisSectionIndices.visSectionUser).Count - 1
                    Dim row As Visio.Row = oShape.Section(VisSectionIndices.visSectionUser).Row(i)
                    ' Each cell is addressed by its row name, so a row named X gives the cell
                    ' "User.X".
                    strText.Append("  User." & row.Name & " = " & SwVisioShape.GetCellFormula(oShape, "User." & row.Name) & vbCrLf)
                Next
            End If
            If oShape.SectionExists(VisSectionIndices.visSectionProp, 0) Then
                For i As Integer = 0 To oShape.Section(VisSectionIndices.visSectionProp).Count - 1
                    Dim row As Visio.Row = oShape.Section(VisSectionIndices.visSectionProp).Row(i)
                    strText.Append("  Prop." & row.Name & " = " & SwVisioShape.GetCellFormula(oShape, "Prop." & row.Name) & vbCrLf)
                Next
            End If
            ' Shape.Connects lists connections where this shape is the from-sheet.
            For Each oConnect As Visio.Connect In oShape.Connects
                strText.Append("  Connection: From " & oConnect.FromSheet.Name & " to " & oConnect.ToSheet.Name & vbCrLf)
            Next
        Next

Done:   oVisioApp.Quit()
        If strErrMsg <> String.Empty Then
            MessageBox.Show(strErrMsg)
        Else
            ' The report is written to Temp\Test.txt under the application folder and opened in
            ' Notepad.
            SwString.StrShowInNotepad(strText.ToString, SwFile.ApplicationPathWithTrailingSlash & "Temp\Test.txt")
        End If
    End Sub
End Class
End Namespace
