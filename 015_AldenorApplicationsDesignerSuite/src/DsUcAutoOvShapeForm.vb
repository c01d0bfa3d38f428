' Dialog for choosing a part number and BOM tag for a Visio shape. Initialize wraps the shape and
' calls PopulateLists, which keeps each device from the document sheet whose manufacturer part
' number maps, via the parts database, to an item code matching one of the shape's filter
' patterns. Those devices are kept in Devices, which both the part-number combo's event handler
' and OK read. Picking a part number rebuilds the BOM-tag list from Devices. OK writes the tag and
' the part number, possibly shortened, back to shape cells and closes.
Imports Microsoft.Office.Interop.Visio
Imports System.Runtime.InteropServices.Marshal
Imports System.Diagnostics.Debug
Imports System.Text.RegularExpressions
Imports Aldenor.VisioAddOns
Imports CBFG = Aldenor.Data.FieldGroups
Imports Aldenor.Data
Imports Aldenor.Windows.Forms
Imports Aldenor.Types

Public Class DsUcAutoOvShapeForm

#Region "Member Variables"

  ''' <summary>
  ''' Sentinel first entry: index 0 means show devices unfiltered, and on OK it means the part
  ''' number is looked up from the chosen BOM tag.
  ''' </summary>
  Const ALL_PARTS As String = "(All Compatible)"

  Private Shape As DsShape
  Private DsGlobals As DsGlobals
  Private Devices As New DsVsdDeviceCollection
  ''' <summary>
  ''' Set only when the parts query returns no table; Initialize returns it to the caller.
  ''' </summary>
  Private LoadError As String = String.Empty

#End Region

#Region "Public Functions"

Public Function Initialize(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal dsGlobals As DsGlobals) As String

  Dim strError As String = String.Empty

  Me.Shape = New DsShape(shp)
  Me.DsGlobals = dsGlobals

  PopulateLists()
  strError = LoadError

  cbxPartNumber.Text = Shape.GetCellStringValue("User.PartNumberDisplay")
  cbxBomTag.Text = Shape.GetCellStringValue("Prop.P15")

  Return strError
End Function

#End Region

#Region "Private Functions"

  Private Sub PopulateLists()

    Dim strError As String = String.Empty

    Dim strSQL As String = "SELECT MfgPartNumber, ItemCode FROM PartProps_PartItemCodes"

    Dim dt As DataTable = DsGlobals.GetPartsDbConnection.ExecuteDataTable(strSQL, strError)
    If dt Is Nothing Then
      LoadError = strError
      Exit Sub
    End If

    Dim table As New SwLookupTable(dt, True)

    ' Get the list of item codes for this controller
    Dim vsdItemCodeFilters As String = Shape.GetCellStringValue("User.ItemCodeFilters")
    ' For example, "CTL*;;IO?" yields two patterns, "CTL*" and "IO?", because empty entries are
    ' dropped; an empty cell yields no patterns, so no device is kept.
    Dim filters() As String = vsdItemCodeFilters.Split(New Char() {CChar(";")}, StringSplitOptions.RemoveEmptyEntries)

    ' Loop through all the devices on the connected Rack and 
    ' create a local memeber collection for faster lookup

    Dim vsd As DsVsdDeviceCollection = DsVsdDeviceCollection.LoadFromDocumentSheet(CType(Shape.Shape, Microsoft.Office.Interop.Visio.IVShape).Document)

    Dim slPartNumbers As New List(Of String)

    For Each device As DsVsdDevice In vsd

      Dim mfgPartNumber As String = device.PartNum

      ' Match the mfg part number to the item code in the parts db

      Dim row As DataRow = table.FindRowCaseInsensitive("MfgPartNumber", mfgPartNumber, "")

      Dim itemCode As String = SwDataRow.GetStringValue(row, "ItemCode", "", "")

      ' Devices whose part number has no row or no item code in the parts table are never offered.
      If itemCode = String.Empty Then
        Continue For
      End If

      For Each filter As String In filters
        Debug.WriteLine(filter & ", " & itemCode)

        ' Uses VB Like wildcards, so item code "CTL-100" matches "CTL*".
        If (itemCode Like filter) Then
          Devices.Add(device)

          If slPartNumbers.Contains(device.PartNum) = False Then
            slPartNumbers.Add(device.PartNum)
          End If
          ' Leaves after the first matching pattern, so a device matched by several patterns is
          ' added only once.
          GoTo NXT 'next device
        End If
      Next

NXT: 'Next device

    Next

    ' Populate Part Number combo box

    slPartNumbers.Sort()

    cbxPartNumber.Items.Clear()
    cbxPartNumber.Items.Add(ALL_PARTS)

    For Each s As String In slPartNumbers
      cbxPartNumber.Items.Add(s)
    Next

    ' Moving from no selection to index 0 raises SelectedIndexChanged, which fills the BOM-tag
    ' list unfiltered.
    cbxPartNumber.SelectedIndex = 0

  End Sub

  Private Sub PopulateDeviceList(ByVal boolFilterByPartNumber As Boolean)

    ' Save the current device and reset the combobox
    Dim strPartNumber As String = SwComboBox.GetSelectedItemAsString(cbxPartNumber, "")
    Dim blnDeviceFound As Boolean = False

    Dim strDevice As String = cbxBomTag.Text
    cbxBomTag.Items.Clear()

    ' Loop through all devices and create a list
    For Each device As DsVsdDevice In Devices
      ' Exact, case-sensitive part-number match when filtering.
      If boolFilterByPartNumber AndAlso device.PartNum <> strPartNumber Then
        Continue For
      End If
      cbxBomTag.Items.Add(device.Device)

      ' The tag already in the box is compared case-insensitively, so "rk1-a" counts as found for
      ' "RK1-A".
      If device.Device.ToLower() = strDevice.ToLower() Then
        blnDeviceFound = True
      End If
    Next

    ' Reset the combo boxes and Cell Values
    If blnDeviceFound OrElse boolFilterByPartNumber = False Then

      cbxBomTag.Text = strDevice

    Else

      cbxBomTag.SelectedIndex = -1
      cbxBomTag.Text = String.Empty

    End If
  End Sub

#End Region

#Region "EventHandlers"

  Private Sub cbxPartNumber_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxPartNumber.SelectedIndexChanged
    If cbxPartNumber.SelectedIndex = 0 Then
      PopulateDeviceList(False)
    Else
      PopulateDeviceList(True)
    End If
  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.Close()
  End Sub

  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

    ' Set the part number and bomtag
    ' Apply the formatting for the part number (if available)

    Dim strFormat As String

    Dim strPartNumber As String = cbxPartNumber.Text

    ' The part number comes from the first device whose tag equals the trimmed, lowercased BOM
    ' text; with no match it stays empty.
    If strPartNumber = ALL_PARTS OrElse strPartNumber = "" Then

      Dim strBomTag As String = cbxBomTag.Text.Trim.ToLower
      strPartNumber = String.Empty

      For Each dev As DsVsdDevice In Devices
        If dev.Device.ToLower = strBomTag Then
          strPartNumber = dev.PartNum
          Exit For
        End If
      Next

    End If

    strFormat = Shape.GetCellStringValue("User.PartNumberFormat")

    ' For format "L8", the text after "L", here "8", is parsed as the length given to StrLeft.
    If strFormat.StartsWith("L") = True Then
      Dim intLength As Integer
      intLength = SwInteger.Parse(strFormat.Substring(1), 0, "")
      strPartNumber = SwString.StrLeft(strPartNumber, intLength)
    End If

    ' Stores the BOM text as typed, without the trimming used for the lookup above.
    Shape.SetCellStringValue("Prop.P15", cbxBomTag.Text)
    Shape.SetCellStringValue("User.PartNumberDisplay", strPartNumber)

    Me.Close()

  End Sub

#End Region

End Class
