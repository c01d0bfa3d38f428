Namespace Aldenor.IO

''' <summary>
''' Levels that SwFile.ApplicationPath strips above bin\ (and bin\debug); RootPath is the application's root folder.
''' </summary>
Public Enum SwAppPathEnum
    RootPath = 2
End Enum

End Namespace
