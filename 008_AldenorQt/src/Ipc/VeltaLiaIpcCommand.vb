' Command identifiers; Unknown is 0, so a value that was never set reads as Unknown.
Option Explicit On
Option Strict On
Option Compare Binary

Namespace Ipc

    Public Enum VeltaLiaIpcCommand

        Unknown

        FileEnsureLatest
        CopyFolders
        ShowStatusForm
        CloseStatusForm
        CheckOpenProject
    End Enum

End Namespace
