' Describes a LON network variable, built either from a DataRow's NvName, NvIndex, SnvtTypeIndex
' and NciAsNvi columns or from explicit values, with its Snvt link assigned separately. ToString
' uses that link to compose a display name, and the list type looks variables up by index.
Imports Aldenor.Data
Imports Aldenor.Types

Namespace Node.Devices.Lon.Snvt
#Region "class VeltaLiaLonNv"
Public Class VeltaLiaLonNv

    Public ParentProfile As VeltaLiaLonProfile

    Public NvName As String = String.Empty
    Public NvIndex As Integer = -1
    Public SnvtTypeIndex As Integer = 0
    Public NciAsNvi As Boolean

    Public Snvt As VeltaLiaLonSnvt

    Public Sub New(drNv As DataRow)

        NvName = SwDataRow.GetStringValue(drNv, "NvName", "", "")
        NvIndex = SwDataRow.GetIntegerValue(drNv, "NvIndex", 0, 0)
        SnvtTypeIndex = SwDataRow.GetIntegerValue(drNv, "SnvtTypeIndex", 0, 0)
        ' The flag is stored as text in the row and converted with SwBoolean.Parse.
        NciAsNvi = SwBoolean.Parse(SwDataRow.GetStringValue(drNv, "NciAsNvi", "", ""))

    End Sub
    Public Sub New(strNvName As String, intNvIndex As Integer, intSnvtTypeIndex As Integer, boolNciAsNvi As Boolean)
        NvName = strNvName
        NvIndex = intNvIndex
        SnvtTypeIndex = intSnvtTypeIndex
        NciAsNvi = boolNciAsNvi
    End Sub
    Public Function IsNci() As Boolean
        ' Case-sensitive prefix test: nciSetpoint with NciAsNvi False is an NCI, while setting
        ' NciAsNvi makes it count as not an NCI.
        Return (Me.NvName.StartsWith("nci") AndAlso Me.NciAsNvi = False)
    End Function
    Public Overloads Function ToString(intElementIndex As Integer) As String
        Dim str As String
        Dim qtnElement As VeltaLiaLonSnvtElement

        ' Start with the base name...
        str = Me.NvName

        ' Now add the next (from SNVT or supported SNVT index)...
        If Not (Me.Snvt Is Nothing) Then
            str &= " (" & Me.Snvt.SnvtName & ")"
            ' An element index of 0 or less adds no element part. Example: nvoTemp linked to an
            ' SNVT named X, with element index 2 not found, gives nvoTemp (X).2{unknown}.
            If intElementIndex > 0 Then
                qtnElement = Me.Snvt.SnvtElements.FindByElementIndex(intElementIndex)
                If qtnElement Is Nothing Then
                    str &= "." & intElementIndex.ToString & "{unknown}"
                Else
                    str &= "." & qtnElement.ElementName
                End If
            End If
        Else
            ' Without a linked SNVT only the type index is shown, for example nvoTemp (5
            ' {unknown}).
            str &= " (" & Me.SnvtTypeIndex.ToString & " {unknown})"
        End If

        Return str

    End Function
End Class
#End Region

#Region "class VeltaLiaLonNvList"
Public Class VeltaLiaLonNvList
    Inherits List(Of VeltaLiaLonNv)

    ''' <summary>
    ''' A linear scan that returns the first match, or Nothing.
    ''' </summary>
    Public Function FindByNvIndex(intNvIndex As Integer) As VeltaLiaLonNv
        For Each qtx As VeltaLiaLonNv In Me
            If qtx.NvIndex = intNvIndex Then
                Return qtx
            End If
        Next
        Return Nothing
    End Function
End Class
#End Region
End Namespace
