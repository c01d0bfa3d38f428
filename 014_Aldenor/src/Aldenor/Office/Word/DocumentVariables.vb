Imports Microsoft.Office.Interop.Word
Imports Word = Microsoft.Office.Interop.Word
Imports Aldenor.Types

Namespace Aldenor.Office.Word
Partial Public Class Document

    ''' <summary>
    ''' Stores each parameter as the document variable of its name, adding missing ones. An empty value
    ''' is stored as one space, because Word deletes a variable set to "".
    ''' </summary>
    Public Shared Sub SetDocumentVariableValues(ByVal doc As Microsoft.Office.Interop.Word.Document, ByVal params As SwParameterCollection, ByRef strError As String)
        For Each param As SwParameter In params
            Try
                Dim strValue As String = If(String.IsNullOrEmpty(param.ParameterValue), " ", param.ParameterValue)
                Dim varFound As Microsoft.Office.Interop.Word.Variable = Nothing
                For Each varWord As Microsoft.Office.Interop.Word.Variable In doc.Variables
                    If varWord.Name = param.ParameterName Then varFound = varWord : Exit For
                Next
                If varFound Is Nothing Then
                    doc.Variables.Add(param.ParameterName, strValue)
                Else
                    varFound.Value = strValue
                End If
            Catch ex As Exception
                strError = "Unable to set document variable '" & param.ParameterName & "': " & ex.Message
                Exit Sub
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Replaces every tag ("&lt;Name&gt;", or "{Name}" when boolParmsFormatedWithBraces) with a
    ''' DOCVARIABLE field of that name, then updates the fields.
    ''' </summary>
    Public Shared Sub ReplaceTagsWithFieldCodes(ByVal doc As Microsoft.Office.Interop.Word.Document, ByVal params As SwParameterCollection, ByRef strError As String, Optional ByVal boolParmsFormatedWithBraces As Boolean = False)
        Dim listRanges As List(Of Microsoft.Office.Interop.Word.Range) = GetAllRangesWithText(doc)
        For Each param As SwParameter In params
            Try
                Dim strFind As String = If(boolParmsFormatedWithBraces, "{" & param.ParameterName & "}", "<" & param.ParameterName & ">")
                ReplaceTagWithFieldCode(listRanges, param, strFind, String.Empty, strError)
            Catch ex As Exception
                strError = "An error has occured while replacing tags with field codes: " & ex.Message
                Exit Sub
            End Try
        Next
        UpdateFields(doc, strError)
    End Sub

End Class
End Namespace
