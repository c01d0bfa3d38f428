' Holds bus nodes and gives linear searches that return the first match in list order, or Nothing
' when none matches. It also has batch operations that walk every member: clearing BACnet network
' numbers, refreshing and expanding. AddUnique keeps duplicates out.
Option Strict On
Option Explicit On

Namespace Node.Buses
  Public Class VeltaLiaBusList
    Inherits List(Of VeltaLiaBusNode)

#Region " FindByBusType, FindByPortName, FindBacnetBus, FindLonBus "
    ''' <summary>
    ''' An empty strPortName matches any port. Passing None also matches a bus of any type whose
    ''' port name equals strPortName. A bus whose own type is None is caught by the first branch
    ''' instead. Port names are compared case-sensitively here, unlike FindByPortName.
    ''' </summary>
    Public Function FindByBusType(ByVal intBusType As VeltaLiaBusType, Optional ByVal strPortName As String = "") As VeltaLiaBusNode
      For Each Bus In Me
        If Bus.BusType.Value = intBusType Then
          If (strPortName = String.Empty) OrElse (strPortName = Bus.PortName.Value) Then
            Return Bus
          End If
        ElseIf (intBusType = VeltaLiaBusType.None) AndAlso (strPortName = Bus.PortName.Value) Then
          Return Bus
        End If
      Next
      Return Nothing
    End Function

    ''' <summary>
    ''' Selects by class through IsBacnetBus, not by BusType, and returns the bus already cast.
    ''' </summary>
    Public Function FindBacnetBus(Optional ByVal strPortName As String = "") As VeltaLiaBacnetBusNode
      For Each Bus In Me
        If Bus.IsBacnetBus Then
          If (strPortName = String.Empty) OrElse (strPortName = Bus.PortName.Value) Then
            Return Bus.CastToBacnetBus
          End If
        End If
      Next
      Return Nothing
    End Function

    Public Function FindLonBus(Optional ByVal strPortName As String = "") As VeltaLiaLonBusNode
      For Each Bus In Me
        If Bus.IsLonBus Then
          If (strPortName = String.Empty) OrElse (strPortName = Bus.PortName.Value) Then
            Return Bus.CastToLonBus
          End If
        End If
      Next
      Return Nothing
    End Function

    Public Function FindByPortName(ByVal strPortName As String) As VeltaLiaBusNode
      For Each Bus In Me
        ' Case-insensitive through ToLower on both sides, so "com1" finds "COM1". A Nothing
        ' strPortName throws.
        If strPortName.ToLower = Bus.PortName.Value.ToLower Then
          Return Bus
        End If
      Next
      Return Nothing
    End Function
#End Region

#Region " ClearBacnetNetworkNumber "
    Public Sub ClearBacnetNetworkNumbers()
      For Each Bus In Me
        If Bus.IsBacnetBus Then
          ' Only buses that are VeltaLiaBacnetBusNode instances are reset. The others are left
          ' unchanged.
          Bus.CastToBacnetBus.BacnetNetworkNumber.Value = 0
        End If
      Next
    End Sub

    Public Sub AddUnique(ByVal bus As VeltaLiaBusNode)
      ' Contains tests with the element's Equals, so an equal bus already in the list is not added
      ' twice.
      If Not Me.Contains(bus) Then
        Me.Add(bus)
      End If
    End Sub
#End Region

    Public Sub RefreshAll()
      For Each Bus As VeltaLiaBusNode In Me
        Bus.Refresh()
      Next
    End Sub

    Public Sub ExpandAll()
      For Each Bus As VeltaLiaBusNode In Me
        Bus.Expand(False)
      Next
    End Sub

  End Class

End Namespace
