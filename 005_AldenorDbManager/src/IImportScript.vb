''' <summary>
''' Runs an import script by file name; ImportScript implements it through ExecuteScript_NonShared.
''' </summary>
Public Interface IImportScript
    Function ExecuteScript(ByVal strImportScriptFileName As String, _
        ByVal strPathList As String, _
        ByVal boolInteractive As Boolean, _
        ByVal srvServer As Aldenor.Data.SwServer) As Aldenor.Types.SwMessageCollection
End Interface
