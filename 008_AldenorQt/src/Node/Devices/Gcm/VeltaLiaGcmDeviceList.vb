' A list of GCM device nodes with linear lookups, each returning the first match. The name lookups
' lowercase both sides, so they ignore case, and need a non-Nothing argument because ToLower is
' called on it. Number lookups compare exactly. A lookup with no match returns Nothing, or -1 for
' the index lookup.
Namespace Node.Devices.Gcm
Public Class VeltaLiaGcmDeviceList
    Inherits List(Of VeltaLiaGcmDeviceNode)

    ''' <summary>
    ''' The argument is lowercased once before the loop, and each GcmName is lowercased as it is
    ''' compared.
    ''' </summary>
    Public Function FindByGcmName(ByVal strGcmName As String) As VeltaLiaGcmDeviceNode
        Dim objGcm As VeltaLiaGcmDeviceNode
        strGcmName = strGcmName.ToLower
        For Each objGcm In Me
            If objGcm.GcmName.ToLower = strGcmName Then
                Return objGcm
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the position of the first case-insensitive GcmName match, or -1 when none exists.
    ''' </summary>
    Public Function FindIndexByGcmName(ByVal strGcmName As String) As Integer
        Dim intIndex As Integer
        strGcmName = strGcmName.ToLower
        For intIndex = 0 To Me.Count - 1
            If Me(intIndex).GcmName.ToLower = strGcmName Then
                Return intIndex
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Compares against the node's Name value, not its GcmName.
    ''' </summary>
    Public Function FindByNetworkObjectName(ByVal strNetworkObjectName As String) As VeltaLiaGcmDeviceNode
        Dim objGcm As VeltaLiaGcmDeviceNode
        strNetworkObjectName = strNetworkObjectName.ToLower
        For Each objGcm In Me
            If objGcm.Name.Value.ToLower = strNetworkObjectName Then
                Return objGcm
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Both numbers must match. FindByGcmNumber, by contrast, returns the first node with that GCM
    ''' number in any network.
    ''' </summary>
    Public Function FindByNetworkAndGcmNumber(ByVal intNetworkNumber As Integer, _
                                        ByVal intGcmNumber As Integer) As VeltaLiaGcmDeviceNode
        Dim objGcm As VeltaLiaGcmDeviceNode
        For Each objGcm In Me
            If objGcm.NetworkNumber.Value = intNetworkNumber AndAlso _
                        objGcm.GcmNumber.Value = intGcmNumber Then
                Return objGcm
            End If
        Next
        Return Nothing
    End Function
    Public Function FindByGcmNumber(ByVal intGcmNumber As Integer) As VeltaLiaGcmDeviceNode
        Dim objGcm As VeltaLiaGcmDeviceNode
        For Each objGcm In Me
            If objGcm.GcmNumber.Value = intGcmNumber Then
                Return objGcm
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The prefix test is done by each node's HasSignalPointDescriptorPrefix; the first node that
    ''' accepts the descriptor is returned.
    ''' </summary>
    Public Function FindBySignalPointDescriptorPrefix(ByVal strPointDescriptor As String) As VeltaLiaGcmDeviceNode
        Dim objGcm As VeltaLiaGcmDeviceNode
        For Each objGcm In Me
            If objGcm.HasSignalPointDescriptorPrefix(strPointDescriptor) Then
                Return objGcm
            End If
        Next
        Return Nothing
    End Function

End Class
End Namespace
