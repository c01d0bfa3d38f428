' Pairs a Can check with a Perform call for copy, cut, paste and delete. Each Perform call returns
' a String.
Namespace UI.Application
Public Interface IVeltaLiaMenuContext
    Function CanCopy() As Boolean
    Function CanCut() As Boolean
    Function CanPaste() As Boolean
    Function CanDelete() As Boolean
    Function PerformCopy() As String
    Function PerformCut() As String
    Function PerformPaste() As String
    Function PerformDelete() As String
End Interface
End Namespace
