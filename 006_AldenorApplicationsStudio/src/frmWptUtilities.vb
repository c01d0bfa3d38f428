Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Types
Imports System.IO
Imports System.Text

Public Class frmWptUtilities

    ' Methods
    Private Sub btnExtractTemplateProperties_Click(sender As Object, e As EventArgs) Handles btnExtractTemplateProperties.Click
        Dim visioApplication As New SwVisioApplication()
        ' The "+" marks where the cell prefix goes; headers drop it and cell lookups replace
        ' it.
        Dim propertyNames() = {"+ModelNum", "+ProfilName", "+MLDevice", "+HdrwType", "+Firmware", "+BNRevName"}
        Dim sb As New StringBuilder
        Dim drawing As Microsoft.Office.Interop.Visio.Document = Nothing
        Dim shape As Microsoft.Office.Interop.Visio.Shape = Nothing
        Dim path As String = Nothing

        ' Create headers
        sb.Append("Folder,File,")

        For Each propertyName In propertyNames

            sb.Append(propertyName.Replace("+", "") & ",")

        Next

        sb.AppendLine()

        Try
        ' Get a list of directories
        For Each directory In SwDirectory.DirectoryGetDirectories(fnbSolutions.FolderName)

            ' Access each drawing
            For Each fileName In SwDirectory.DirectoryGetFiles_DEPRECATED(directory, "*.vst")

                lblStatus.Text = "Scanning " & fileName & "..."

                drawing = visioApplication.OpenDrawing(fileName, SwShape.IntegerStatus.Normal)

                ' If drawing fails to open, skip it
                If drawing Is Nothing Then
                    ' Continue For skips only this template, so scanning goes on with the
                    ' rest of this folder's templates.
                    Continue For
                End If

                shape = drawing.DocumentSheet

                ' Access each of the custom properties and append to csv file
                sb.Append(SwString.StrCsv(SwFile.FileSpecFileName(directory)) & "," & SwString.StrCsv(SwFile.FileSpecFileName(fileName)) & ",")

                For Each propertyName In propertyNames

                    ' Each "+" becomes the cell prefix, so "+ModelNum" reads cell
                    ' "Prop._pHWModelNum"; values come in the same order as the header
                    ' columns.
                    sb.Append(SwString.StrCsv(SwVisioShape.GetCellStringValue(shape, propertyName.Replace("+", "Prop._pHW"))) & ",")

                Next

                sb.AppendLine()

                drawing.Close()

            Next

        Next

        Finally
        lblStatus.Text = String.Empty

        ' Quit Visio
        visioApplication.Quit()
        End Try

        ' Write file
        path = "C:\Temp\WPT Templates.csv"
        SwFile.FileWriteAll(path, sb.ToString)
        VeltaLiaMessageBox.ShowMessage("File written to " & path)

        ' Display any errors
        If visioApplication.ErrorMessage <> String.Empty Then
            ' Errors are shown only after the report is written, so the file exists even when
            ' some templates failed.
            VeltaLiaMessageBox.ShowError(visioApplication.ErrorMessage)
        End If

    End Sub

End Class
