' Lets VBA callers open the Prometheus condition editor dialog in two ways: one reads questions
' from an Excel worksheet, the other from a document path with an option to use cached questions.
' Both methods first make sure VeltaLiaGlobals.Current exists, then create a fresh dialog. They
' pass boolCanceled and strError through to InitializeAndShow, close the dialog and return the
' condition string it produced.
Imports Microsoft.Office.Interop
Imports Aldenor.Qt

<CLSCompliant(False)> _
Public Interface ISwPrometheusForVba
    Function ShowConditionEditorUsingXls(ByVal xlsQuestions As Excel.Worksheet, _
                                         ByVal strCurrentCondition As String, _
                                         ByRef boolCanceled As Boolean, _
                                         ByRef strError As String) As String

    Function ShowConditionEditorUsingXml(ByVal strDocFulllPath As String, _
                                         ByVal strCurrentCondition As String, ByVal boolUseCacheQuestions As Boolean, _
                                         ByRef boolCanceled As Boolean, _
                                         ByRef strError As String) As String
End Interface

<CLSCompliant(False)> _
Public Class SwPrometheusForVba
    Implements ISwPrometheusForVba

    ''' <summary>
    ''' Creates globals only when none exist, unlike Document_OnLoad, which always replaces them, so
    ''' an instance left by an earlier drawing load is reused as is.
    ''' </summary>
    Private Sub CheckVeltaLiaGlobals()
        'Check if VeltaLiaGlobals has been initialized
        '-----------------------------------------
        If VeltaLiaGlobals.Current Is Nothing Then
            'Initialize Global Paths
            '-----------------------
            VeltaLiaGlobals.Current = New VeltaLiaGlobals
            ' Initialization runs only for the instance just created; an existing instance is not
            ' re-initialized.
            VeltaLiaGlobals.Current.InitializeCommon()
        End If
    End Sub

    Function ShowConditionEditorUsingXls(ByVal xlsQuestions As Excel.Worksheet, _
                                         ByVal strCurrentCondition As String, _
                                         ByRef boolCanceled As Boolean, _
                                         ByRef strError As String) As String Implements ISwPrometheusForVba.ShowConditionEditorUsingXls

        Dim objDialog As VeltaLiaFormPrometheusEnableConditionEditor
        '
        CheckVeltaLiaGlobals()
        '
        objDialog = New VeltaLiaFormPrometheusEnableConditionEditor
        Dim strCondition As String = objDialog.InitializeAndShow(xlsQuestions, strCurrentCondition, boolCanceled, strError)
        ' Close runs after InitializeAndShow has returned, so the condition is captured first and
        ' the dialog is closed whether the user confirmed or canceled.
        objDialog.Close()
        '
        Return strCondition
    End Function

    Function ShowConditionEditorUsingXml(ByVal strDocFullPath As String, _
                                         ByVal strCurrentCondition As String, ByVal boolUseCacheQuestions As Boolean, _
                                         ByRef boolCanceled As Boolean, _
                                         ByRef strError As String) As String Implements ISwPrometheusForVba.ShowConditionEditorUsingXml

        Dim objDialog As VeltaLiaFormPrometheusEnableConditionEditor
        CheckVeltaLiaGlobals()
        '
        objDialog = New VeltaLiaFormPrometheusEnableConditionEditor
        ' boolUseCacheQuestions is handed straight to the dialog; this method does no caching of
        ' its own.
        Dim strCondition As String = objDialog.InitializeAndShow(strDocFullPath, strCurrentCondition, boolUseCacheQuestions, boolCanceled, strError)
        objDialog.Close()
        '
        Return strCondition
    End Function

End Class
