''' <summary>
''' Holds four fixed point-line type names as string constants, each value spelled the same as its
''' constant's name.
''' </summary>
Public Class DsUcPointLineType
    Public Const TopBottomSingleWire As String = "TopBottomSingleWire"
    Public Const TopBottomBentWire As String = "TopBottomBentWire"
    Public Const TopBottomAngledWire As String = "TopBottomAngledWire"
    Public Const TopBottomBentWireDiagonalShift As String = "TopBottomBentWireDiagonalShift"

End Class
