Imports Aldenor.IO
Imports Microsoft.Office.Interop

''' <summary>
''' Runs Studio's Designer Suite functions for macros of drawings made with the older Designer
''' Suite, by function name, on the application's active drawing.
''' </summary>
Public Class VeltaLiaDsMigration

    ''' <summary>
    ''' Returns the error text, empty on success. Names: Document_Scan (scans the drawing into the
    ''' project database) and UpdateSystemListToVsd (writes the project's systems into the drawing).
    ''' </summary>
    Public Shared Function CallDs5(ByVal visApp As Visio.Application, ByVal strFunctionName As String, ByVal strProjectDbFileName As String, _
                                   ByVal intVsdFileId As Integer, ByVal strAppPath As String, ByVal strPartsDbFileName As String, _
                                   ByVal intVeltaLiaProjectId As Integer, ByVal strVeltaLiaProjectName As String) As String
        Dim objDsContext As New VeltaLiaDsContext(strProjectDbFileName, intVsdFileId)
        objDsContext.PartsDbFileName = strPartsDbFileName
        SwFile.ApplicationPathSet(strAppPath)

        Select Case strFunctionName
            Case "Document_Scan"
                Return New VeltaLiaDsProjectDb(objDsContext).ScanVisioFile(visApp.ActiveDocument, intVsdFileId, True, -1, True)
            Case "UpdateSystemListToVsd"
                Return New VeltaLiaDsProjectDb(objDsContext).UpdateSystemListToVsd(visApp.ActiveDocument, intVsdFileId)
            Case Else
                Return "Unknown Designer Suite function '" & strFunctionName & "'."
        End Select
    End Function

End Class
