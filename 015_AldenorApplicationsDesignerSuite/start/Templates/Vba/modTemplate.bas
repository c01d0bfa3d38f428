Attribute VB_Name = "modTemplate"
' Template macros that Designer Suite loads into each drawing it opens (DsVisioDrawing.OpenDrawing).
Option Explicit

Public Sub DsAfterDocumentLoaded()
    ' Called by Designer Suite once the macros are loaded.
End Sub
