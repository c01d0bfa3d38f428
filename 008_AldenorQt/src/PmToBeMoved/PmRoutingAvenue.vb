' Records one avenue's horizontal span on the routing page, its position in the map's avenue list,
' the vertical lane set later assigned to it, and whether it is kept on a sub-page.
Namespace PmToBeMoved
Public Class PmRoutingAvenue
    Public Map As PmRoutingMap
    Public Index As Integer
    Public XLeft, XRight As Double
    Public ReadOnly Property XCenter() As Double
        Get
            Return (XLeft + XRight) / 2
        End Get
    End Property
    Public ReadOnly Property Width() As Double
        Get
            Return XRight - XLeft
        End Get
    End Property
    Public VLaneSet As PmRoutingVLaneSet
    Public IncludeOnSubPage As Boolean
    Public Sub New(ByVal map As PmRoutingMap, ByVal intIndex As Integer, ByVal dblXLeft As Double, ByVal dblXRight As Double)
        Me.Map = map
        Me.Index = intIndex
        Me.XLeft = dblXLeft
        Me.XRight = dblXRight
    End Sub
End Class
End Namespace
