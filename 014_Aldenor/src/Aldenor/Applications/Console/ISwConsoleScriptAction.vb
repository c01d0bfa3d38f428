Imports Aldenor.Types

Namespace Aldenor.Applications.Console

''' <summary>
''' An action class that a console script names by assembly and class; ExecuteAction runs it.
''' </summary>
Public Interface ISwConsoleScriptAction
    Function ExecuteAction(ByVal conAction As SwConsoleScriptAction) As SwMessageCollection
End Interface

End Namespace
