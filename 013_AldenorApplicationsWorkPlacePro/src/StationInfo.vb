' Holds what GetStationInfo learned about one station, for return to COM callers.
Option Strict On
Option Explicit On 

Imports Aldenor.IO
Imports Aldenor.Net
Imports Aldenor.Types

Public Class StationInfo
   Public StationIsUp As Boolean
   Public StationName As String
   Public StationType As String           ' ES, UNC
   Public PrismInfo As String
End Class
