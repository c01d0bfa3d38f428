Attribute VB_Name = "ThisDocument"
' Code that Designer Suite puts into the drawing's ThisDocument (DsVisioDrawing.OpenDrawing).
Option Explicit
