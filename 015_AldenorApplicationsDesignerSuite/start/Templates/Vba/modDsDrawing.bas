Attribute VB_Name = "modDsDrawing"
' Drawing macros that Designer Suite loads after modTemplate (DsVisioDrawing.OpenDrawing).
Option Explicit
