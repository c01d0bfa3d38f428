Imports Aldenor.IO
Imports Microsoft.Office.Interop

''' <summary>
''' Runs Studio's Designer Suite functions for macros of drawings made with the older Designer
''' Suite, by function name, on the application's active drawing.
''' </summary>
Public Class VeltaLiaDsMigration

    ''' <summary>
    ''' Returns the error text, empty on success. Names: Document_Scan (scans the drawing into the
    ''' project database), UpdateSystemListToVsd (writes the project's systems into the drawing),
    ''' and Designer Suite's shape tools: PartProperties, SmartClone and the Universal Controller's
    ''' CioModuleOrder (on the selected shape), SxwModuleOrder (on the drawing) and
    ''' BuildControllerShapes (draws the Universal Controller shapes on the active page).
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
            Case "PartProperties", "SmartClone", "BuildControllerShapes", "CioModuleOrder", "SxwModuleOrder"
                Return CallDesignerSuiteShapeTool(visApp, strFunctionName)
            Case Else
                Return "Unknown Designer Suite function '" & strFunctionName & "'."
        End Select
    End Function

    ''' <summary>
    ''' Runs one of Designer Suite's shape tools with its settings (the ini file of its install path,
    ''' the application path set above). Returns the error text.
    ''' </summary>
    Private Shared Function CallDesignerSuiteShapeTool(ByVal visApp As Visio.Application, ByVal strFunctionName As String) As String
        Dim dsg As New Aldenor.Applications.DesignerSuite.DsGlobals(True)
        Dim strError As String = String.Empty
        If strFunctionName = "BuildControllerShapes" Then
            Return New Aldenor.Applications.DesignerSuite.DsUcShapeBuilder().StartShapeBuildProcess(visApp.ActivePage, _
                Aldenor.Applications.DesignerSuite.DsUcControllerDictionary.GetShapeClassList(), Nothing, True, False, False)
        End If
        If strFunctionName = "SxwModuleOrder" Then
            Using frm As New Aldenor.Applications.DesignerSuite.DsUcFormSxwModuleOrder
                strError = frm.Initialize(visApp.ActiveDocument)
                If strError = String.Empty Then frm.ShowDialog()
            End Using
            Return strError
        End If
        If visApp.ActiveWindow Is Nothing OrElse visApp.ActiveWindow.Selection.Count = 0 Then Return "Select a shape first."
        Dim shp As Visio.Shape = visApp.ActiveWindow.Selection(1)
        If strFunctionName = "CioModuleOrder" Then
            Using frm As New Aldenor.Applications.DesignerSuite.DsUcFormCioModuleOrder
                strError = frm.Initialize(shp)
                If strError = String.Empty Then frm.ShowDialog()
            End Using
        ElseIf strFunctionName = "SmartClone" Then
            Using frm As New Aldenor.Applications.DesignerSuite.frmDsSmartClone
                strError = frm.Initialize(shp, dsg, "Generic")
                If strError = String.Empty Then frm.ShowDialog()
            End Using
        Else
            Using frm As Aldenor.Applications.DesignerSuite.frmDsPartProperties = Aldenor.Applications.DesignerSuite.frmDsPartProperties.CreatePartPropertiesForm(New Aldenor.Applications.DesignerSuite.DsShape(shp))
                strError = frm.Initialize(shp, dsg, False)
                If strError = String.Empty AndAlso Not frm.CloseFormImmediately Then frm.ShowDialog()
            End Using
        End If
        Return strError
    End Function

End Class
