''' -----------------------------------------------------------------------------
''' Project	 : Aldenor.Applications.DesignerSuite
''' Class	 : DsVsdDevice
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' This class represents a single Device from the DeviceList Table
''' </summary>
''' -----------------------------------------------------------------------------
Public Class DsVsdDevice
    Inherits DsVsdDeviceGeneratedBase

#Region "Build From String Data"
    ''' <summary>
    ''' Serializes to nine backtick-separated fields with the version tag first:
    ''' "V1`Device`PartNum`DeviceType`AI`AO`DI`DO`LCM". LoadFromString reads this layout back.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strReturn = "V1`" & _
            Device & "`" & PartNum & "`" & CStr(DeviceType) & "`" & AIData & "`" & _
            AOData & "`" & DIData & "`" & DOData & "`" & LCM
        Return strReturn
    End Function

    Public Function LoadFromString(ByVal strDataRow As String) As Boolean
        ' The "DUMMY`" prefix shifts the fields so that strValues(1) is the tag. A blank or non-V1
        ' row returns False before any property changes, and fewer than nine fields throw
        ' IndexOutOfRangeException.
        Dim strValues() As String = ("DUMMY`" & strDataRow).Split("`")

        If strValues(1) <> "V1" Then
            Return False 'Unknown Version
        End If
        Device = strValues(2)
        PartNum = strValues(3)
        DeviceType = Val(strValues(4))
        AIData = strValues(5)
        AOData = strValues(6)
        DIData = strValues(7)
        DOData = strValues(8)
        LCM = strValues(9)

        Return True
    End Function

    Public Function GetDataField(ByVal strAIDIAODO As String) As String
        ' Matches only the first two letters, case-insensitively, so "di" and "DIx" both return
        ' DIData.
        Select Case UCase(Left(strAIDIAODO, 2))
            Case "AI" : Return AIData
            Case "AO" : Return AOData
            Case "DI" : Return DIData
            Case "DO" : Return DOData
            Case Else : Return String.Empty
        End Select
    End Function
#End Region

End Class
