' Builds a device collection from rows stored as strings in cells of a Visio document's sheet, and
' finds devices by name.
Imports Microsoft.Office.Interop
Imports Aldenor.Office

''' -----------------------------------------------------------------------------
''' Project	 : Aldenor.Applications.DesignerSuite
''' Class	 : DsVsdDeviceCollection
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' This is COM collection class is used to manage one to many relationships between
''' objects.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class DsVsdDeviceCollection
    Inherits DsVsdDeviceCollectionGeneratedBase


    Public Shared Function LoadFromDocumentSheet(ByVal docActive As Visio.Document) As DsVsdDeviceCollection
        Dim objCollection As New DsVsdDeviceCollection

        Dim shpSheet As Visio.Shape = docActive.DocumentSheet
        Dim intRowCount As Integer = SwVisioShape.GetCellIntegerValue(shpSheet, "Prop.DeviceTableRowCount")
        ' The count cell sets the upper bound, but the loop stops at the first row LoadFromString
        ' rejects. Rows after a blank or non-V1 row are never loaded, even when the count is
        ' higher.
        For intRow As Integer = 1 To intRowCount 'Rows automatically starts at 1
            Dim strDataRow As String = SwVisioShape.GetCellStringValue(shpSheet, DsCellNames.DeviceList.DeviceListRow(intRow))
            Dim objRow As New DsVsdDevice
            If Not objRow.LoadFromString(strDataRow) Then
                Exit For 'Empty Row
            End If
            objCollection.Add(objRow)
        Next

        Return objCollection
    End Function

    Public Function FindDevice(ByVal strDevice As String) As DsVsdDevice
        ' A linear, case-insensitive scan. The first device whose name matches wins, and Nothing
        ' means no match.
        For Each objDevice As DsVsdDevice In Me
            If LCase(objDevice.Device) = LCase(strDevice) Then
                Return objDevice
            End If
        Next
        Return Nothing
    End Function
End Class
