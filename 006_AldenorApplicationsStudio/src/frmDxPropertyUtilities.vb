' Turns a pasted list of "name, type" lines into Visual Basic source text. Each line yields a
' backing field, a lazily created read-only property, a property-definition call and an
' auto-generate tab call, and each kind is collected in its own StringBuilder. The four sections
' are written out in that order only once every line passes; the first malformed line stops the
' run and shows a message instead.
Imports System.Text
Imports SwStr = Aldenor.Types.SwString

Public Class frmDxPropertyUtilities
    Private Sub btnGenerateCode_Click(sender As Object, e As EventArgs) Handles btnGenerateCode.Click
        Dim strError As String = String.Empty
        txtOutput.Clear()
        Dim sbVars As New StringBuilder
        Dim sbProperties As New StringBuilder
        Dim sbFlagsList As New StringBuilder
        Dim sbAutoGenerate As New StringBuilder
        ' Blank entries are skipped below, but a line of only spaces is not empty, has no comma
        ' and is reported as invalid.
        Dim lines As String() = SwStr.SplitLines(txtInput.Text, True)
        For Each line In lines
            If line = String.Empty Then
                Continue For
            End If
            Dim data As String()
            ' Exactly one comma is required: "Width, Size" gives two parts, while "A,B,C" gives
            ' three and stops the whole run.
            If InStr(line, ",") > 0 Then
                data = line.Split(","c)
                If data.Length <> 2 Then
                    strError = "Inavlid input line: '" + line + "'"
                    ' Jumping to ShowError skips every AppendText, so the already cleared output
                    ' box stays empty even when earlier lines parsed.
                    GoTo ShowError
                End If
            Else
                strError = "Inavlid input line: '" + line + "'"
                GoTo ShowError
            End If
            Dim strName As String = data(0).Trim
            Dim strType As String = data(1).Trim
            ' A name given with its prefix, such as "mvarWidth", becomes "Width", so the field is
            ' not written as "mvarmvarWidth".
            If strName.StartsWith("mvar") Then
                strName = Mid(strName, 5)
            End If
            ' The prefix check ignores case: "Color" becomes "VeltaLiaDxColor", while "swqtdxColor" is
            ' kept as written.
            If Not strType.ToLower.StartsWith("swqtdx") Then
                strType = "VeltaLiaDx" + strType
            End If

            sbVars.AppendLine("Private mvar" + strName + " As " + strType)
            sbProperties.AppendLine("'''<summary></summary>")
            sbProperties.AppendLine("'''<remarks></remarks>")
            sbProperties.AppendLine("Public ReadOnly Property " + strName + "() As " + strType)
            sbProperties.AppendLine("    Get")
            sbProperties.AppendLine("        If mvar" + strName + " Is Nothing Then")
            sbProperties.AppendLine("            mvar" + strName + " = New " + strType)
            sbProperties.AppendLine("        End If")
            sbProperties.AppendLine("        Return mvar" + strName)
            sbProperties.AppendLine("    End Get")
            sbProperties.AppendLine("End Property")
            sbProperties.AppendLine("")

            sbFlagsList.AppendLine("listDefinitions.AddPropertyDefinition(""" + strName + """, """", VeltaLiaNodePropertyFlags.InXml)")

            sbAutoGenerate.AppendLine("tabAutoGenerate.AddProperty(Me.NodeProperties(""" + strName + """), VeltaLiaPropertyTabNames.DetailsTabName)")
        Next
        ' Each section is followed by two extra line breaks so the four blocks stand apart.
        txtOutput.AppendText(sbVars.ToString + vbCrLf + vbCrLf)
        txtOutput.AppendText(sbProperties.ToString + vbCrLf + vbCrLf)
        txtOutput.AppendText(sbFlagsList.ToString + vbCrLf + vbCrLf)
        txtOutput.AppendText(sbAutoGenerate.ToString + vbCrLf + vbCrLf)
        txtOutput.SelectionStart = 0
        txtOutput.ScrollToCaret()
' Reached both after success, with strError still empty so nothing is shown, and from the error
' jumps.
ShowError:
        If strError <> String.Empty Then
            MessageBox.Show(strError)
        End If
    End Sub
End Class
