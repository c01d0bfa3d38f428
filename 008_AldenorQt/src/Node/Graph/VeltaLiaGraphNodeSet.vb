' Ties a fixed set of node-set choices to a WinForms combo box. One routine fills the box with
' labelled items whose integer value is the matching enum member, and two others read or set the
' selection through those values. Reading and selecting only work as intended after the box has
' been filled by the populate routine.
Imports Aldenor
Imports Aldenor.Windows.Forms

Namespace Node.Graph
    Public Class VeltaLiaGraphNodeSet
        Public Shared Sub PopulateComboBox(ByVal cbx As System.Windows.Forms.ComboBox)
            ' Clearing first lets the box be refilled without duplicate entries.
            cbx.Items.Clear()
            cbx.Items.Add(New SwListBoxItem("All", VeltaLiaGraphNodeSetName.All))
            cbx.Items.Add(New SwListBoxItem("ASD Devices", VeltaLiaGraphNodeSetName.AsdDevices))
            cbx.Items.Add(New SwListBoxItem("GCM Devices", VeltaLiaGraphNodeSetName.GcmDevices))
            cbx.Items.Add(New SwListBoxItem("BACnet Devices", VeltaLiaGraphNodeSetName.BacnetDevices))
            cbx.Items.Add(New SwListBoxItem("Devices", VeltaLiaGraphNodeSetName.Devices))
            cbx.Items.Add(New SwListBoxItem("Lon Nodes", VeltaLiaGraphNodeSetName.LonNodes))
            cbx.Items.Add(New SwListBoxItem("Lon Devices", VeltaLiaGraphNodeSetName.LonDevices))
            cbx.Items.Add(New SwListBoxItem("Buses", VeltaLiaGraphNodeSetName.Buses))
            cbx.Items.Add(New SwListBoxItem("Screens", VeltaLiaGraphNodeSetName.Screens))
            cbx.Items.Add(New SwListBoxItem("Folders", VeltaLiaGraphNodeSetName.Folders))
            cbx.Items.Add(New SwListBoxItem("Systems", VeltaLiaGraphNodeSetName.Systems))
            ' The compiler-devices entry exists only in developer mode, so outside it no item
            ' carries that value for later selection.
            If VeltaLiaGlobals.Current.DeveloperMode Then
                cbx.Items.Add(New SwListBoxItem("Compiler Devices", VeltaLiaGraphNodeSetName.COMPILERDEVICES))
            End If
            ' Starts the box on the first entry, All.
            cbx.SelectedIndex = 0
        End Sub
        Public Shared Function GetComboBoxSelectedValue(ByVal cbx As System.Windows.Forms.ComboBox) As VeltaLiaGraphNodeSetName
            ' A missing combo box yields Unknown instead of throwing.
            If cbx Is Nothing Then Return VeltaLiaGraphNodeSetName.Unknown
            Return CType(SwComboBox.GetSelectedSwListBoxItemIntegerValue(cbx), VeltaLiaGraphNodeSetName)
        End Function
        Public Shared Function SetComboBoxSelectedValue(ByVal cbx As System.Windows.Forms.ComboBox, _
                                                        ByVal strItemTypeEnumValueText As String) As Boolean
            If cbx Is Nothing Then Return False
            'Note: when adding or removing, make sure ALL places where this is set are updated.
            Dim ReportType As VeltaLiaGraphNodeSetName = SwEnum.Parse(Of VeltaLiaGraphNodeSetName)(strItemTypeEnumValueText, VeltaLiaGraphNodeSetName.Unknown)
            If ReportType = VeltaLiaGraphNodeSetName.Unknown Then Return False
            ' The result depends on an item with this integer value being present in the box.
            Return SwComboBox.SelectSwListBoxItemIntegerValue(cbx, CInt(ReportType))
        End Function


    End Class

End Namespace
