''' <summary>
''' Shared routines that fill dialog combo boxes from the device sheet of a Visio document or from
''' the user database. Device and point lists are rebuilt on every call from a freshly loaded
''' DsVsdDeviceCollection. Software tags come from a SQL query run through PopulateComboBox, and any
''' error text it returns is shown to the user.
''' </summary>
Public Class DsPartDialogHelperUtilities

	Public Shared Sub PopulatePtDeviceNames(ByVal cbxDevice As ComboBox, ByVal strPtFilter As String, ByVal docActive As Microsoft.Office.Interop.Visio.Document)
		cbxDevice.Items.Clear()
		Dim dsvDevCol As DsVsdDeviceCollection = DsVsdDeviceCollection.LoadFromDocumentSheet(docActive)

		'   Collect the devices that have the point type
		Dim alDevices As New ArrayList
		' A device is listed only when its data field for the point type holds something other
		' than commas.
		For Each dsvDev As DsVsdDevice In dsvDevCol
			Dim bPtExists As Boolean = PtExists(dsvDev.GetDataField(strPtFilter))
			If bPtExists Then
				alDevices.Add(dsvDev.Device)
			End If
		Next

      '   Sort and add to combobox
      Dim strArray As String() = Types.SwArrayList.ToArrayOfString(alDevices)
      Array.Sort(strArray)
      For Each strDevice As String In strArray
			'   Add to the combo-box
         cbxDevice.Items.Add(strDevice)
		Next
	End Sub

	''' <summary>
	''' Examples: ",," and an empty string give False, and ",A1," gives True.
	''' </summary>
	Private Shared Function PtExists(ByVal strData As String) As Boolean
		'   Strip out all commas; if any text remains, then the PT exists
		Dim strTrimmed As String = String.Empty
		For i As Integer = 1 To Len(strData)
			If Mid(strData, i, 1) <> "," Then
				strTrimmed = strTrimmed & Mid(strData, i, 1)
			End If
		Next i

		Return (strTrimmed <> String.Empty)
	End Function

	Public Shared Sub PopulateP1P2(ByVal cbxPointP1 As ComboBox, ByVal cbxPointP2 As ComboBox, ByVal strDevice As String, ByVal strPointType As String, ByVal docActive As Microsoft.Office.Interop.Visio.Document)
		Dim dsvDevCol As DsVsdDeviceCollection = DsVsdDeviceCollection.LoadFromDocumentSheet(docActive)
      Dim dsvDev As DsVsdDevice

      Dim strSavedP1Text As String = cbxPointP1.Text
      Dim strSavedP2Text As String = cbxPointP2.Text

      '   Find the selected Device
      dsvDev = dsvDevCol.FindDevice(strDevice)
      ' An unknown device leaves both lists and their text unchanged.
      If Not dsvDev Is Nothing Then

         '   Clear combo boxes
         cbxPointP1.Items.Clear()
         cbxPointP2.Items.Clear()

         '   Load the PT tagname from the VSD sheet
         Dim strPtPinTagname As String = dsvDev.GetDataField(strPointType)

			'   Parse the VSD tagnames into an easy-to-use array
			Dim strTagnames As String() = strPtPinTagname.Split(New Char() {","c})
         ' The field holds P1,P2 pairs: "A,B,C,D" gives P1 items A and C and P2 items B and D. A
         ' trailing unpaired entry is ignored, and a pair with an empty first entry is skipped
         ' whole, which keeps both lists index-aligned.
         For i As Integer = 0 To strTagnames.Length - 2 Step 2
            '   Add to the combo-box
            If strTagnames(i) <> String.Empty Then
               cbxPointP1.Items.Add(strTagnames(i))
               cbxPointP2.Items.Add(strTagnames(i + 1))
            End If
         Next

         '   Restore original text
         Windows.Forms.SwComboBox.SetText(cbxPointP1, strSavedP1Text)
         Windows.Forms.SwComboBox.SetText(cbxPointP2, strSavedP2Text)
      End If
   End Sub

	Public Shared Sub PopulateSoftwareTags(ByVal cbxSoftwareTag As ComboBox, ByVal strPointType As String, ByVal dsGlobals As DsGlobals)
		Dim strSqlCmd As String = "SELECT * FROM tblSoftwareTags"
		' An empty point type lists every software tag; otherwise only rows with that type are
		' listed.
		If strPointType <> String.Empty Then
			strSqlCmd = strSqlCmd & " WHERE strPtType = " & Types.SwString.StrSql(strPointType)
		End If
		strSqlCmd = strSqlCmd & " ORDER BY strSoftware"
		Dim strSaveText As String = cbxSoftwareTag.Text
		Dim strError As String = PopulateComboBox(cbxSoftwareTag, dsGlobals.Application.UserDatabasePath, strSqlCmd, "strSoftware")
		If strError <> String.Empty Then
			MessageBox.Show(strError)
		End If
        '   Restore original text
        If strSaveText <> String.Empty Then
			Windows.Forms.SwComboBox.SetText(cbxSoftwareTag, strSaveText)
		End If
	End Sub
   Public Shared Function PopulateComboBox(ByVal cbxComboBox As ComboBox, ByVal strDbFileName As String, ByVal strCmd As String, ByVal strDisplayAndValueFieldName As String) As String
		Dim strError As String = String.Empty
		Dim swDb As New Data.SwDbConnection(strDbFileName)
		Dim dt As DataTable = swDb.ExecuteDataTable(strCmd, "Results", strError)
		' On failure the existing items are kept and the error text is returned; on success the
		' returned text is whatever the query left in strError.
		If dt Is Nothing Then
         Return strError
      End If
      cbxComboBox.Items.Clear()
      For Each dr As DataRow In dt.Rows
         cbxComboBox.Items.Add(Data.SwDataRow.GetStringValue(dr, strDisplayAndValueFieldName, "", ""))
      Next dr
      Return strError
   End Function

End Class
