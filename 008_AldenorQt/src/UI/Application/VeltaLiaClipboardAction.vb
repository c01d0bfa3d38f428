' Clipboard actions starting at 1, so no member is 0.
Namespace UI.Application
Public Enum VeltaLiaClipboardAction
    Cut = 1
    Copy
    RestoreDeleted
End Enum
End Namespace
