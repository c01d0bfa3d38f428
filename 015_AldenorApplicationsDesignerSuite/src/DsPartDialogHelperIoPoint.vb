''' <summary>
''' Links the I/O point combo boxes of a part properties dialog to Prop cells of a Visio-backed
''' shape. Initialize finds the boxes by name inside IoPointFieldsContainer and fills the device and
''' software tag lists for the current PointType. The device and P1 property setters attach change
''' handlers, so picking a device refills the P1/P2 lists and picking a P1 selects the matching P2.
''' LoadValuesFromShape and SaveValuesToShape copy text between the boxes and the cells, and
''' changing PointType refills the lists.
''' </summary>
Public Class DsPartDialogHelperIoPoint
    Private mvarPartPropertiesForm As frmDsPartProperties
    Private mvarIoPointFieldsContainer As Control
    Private mvarShape As DsShape
    Private mvarDsGlobals As DsGlobals

	Private mvarPointType As String
   ''' <summary>
   ''' Shape cell names read and written for each field; they are public, so callers can point them
   ''' at other cells.
   ''' </summary>
   Public PointTypeCellName As String = "Prop.P19"

	Private mvarSoftwareTagComboBox As ComboBox
   Public SoftwareTagCellName As String = "Prop.P16"

   Private mvarDeviceComboBox As ComboBox
   Public DeviceCellName As String = "Prop.P15"

   Private mvarPointP1ComboBox As ComboBox
   Public PointP1CellName As String = "Prop.P17"

   Private mvarPointP2ComboBox As ComboBox
   Public PointP2CellName As String = "Prop.P18"

	Public Sub New(ByVal frmDsPartProperties As frmDsPartProperties, ByVal ctlIoPointFieldsContainer As Control, ByVal shp As DsShape, ByVal dsGlobals As DsGlobals)
        ' Order matters: the PartPropertiesForm setter copies the form's shape, then Shape = shp
        ' replaces it, so the passed shape wins.
        PartPropertiesForm = frmDsPartProperties
        IoPointFieldsContainer = ctlIoPointFieldsContainer
		Shape = shp
		mvarDsGlobals = dsGlobals
    End Sub

   ''' <summary>
   ''' Only boxes that are still Nothing are looked up, so calling Initialize again does not attach
   ''' the change handlers a second time through this path; assigning through the properties is what
   ''' wires the handlers.
   ''' </summary>
   Private Sub FindComboBoxes()
      Dim ctlIoPointFieldsContainer As Control = IoPointFieldsContainer
      If Not ctlIoPointFieldsContainer Is Nothing Then
         If SoftwareTagComboBox Is Nothing Then
            SoftwareTagComboBox = CType(Windows.Forms.SwForm.FindControlByName(ctlIoPointFieldsContainer, "cbxSoftwareTag", False), ComboBox)
         End If
         If DeviceComboBox Is Nothing Then
				DeviceComboBox = CType(Windows.Forms.SwForm.FindControlByName(ctlIoPointFieldsContainer, "cbxDevice", False), ComboBox)
			End If
			If PointP1ComboBox Is Nothing Then
				PointP1ComboBox = CType(Windows.Forms.SwForm.FindControlByName(ctlIoPointFieldsContainer, "cbxPointP1", False), ComboBox)
			End If
			If PointP2ComboBox Is Nothing Then
				PointP2ComboBox = CType(Windows.Forms.SwForm.FindControlByName(ctlIoPointFieldsContainer, "cbxPointP2", False), ComboBox)
			End If
      End If
   End Sub

	Public Sub Initialize()
      FindComboBoxes()
		UpdateDeviceCombobox()
		UpdateSoftwareTagCombobox()
	End Sub

   ''' <summary>
   ''' Repopulating clears the items, so the current text is saved first and put back when it was
   ''' not empty.
   ''' </summary>
   Private Sub UpdateDeviceCombobox()
		If Not DeviceComboBox Is Nothing Then
			Dim strDevice As String = DeviceComboBox.Text
			If Not DeviceComboBox Is Nothing Then
				DsPartDialogHelperUtilities.PopulatePtDeviceNames(DeviceComboBox, PointType, CType(Shape.Shape, Microsoft.Office.Interop.Visio.Shape).Document)
			End If
			If strDevice <> String.Empty Then
				Windows.Forms.SwComboBox.SetText(DeviceComboBox, strDevice)
			End If
		End If
	End Sub

	Private Sub UpdateSoftwareTagCombobox()
		If Not SoftwareTagComboBox Is Nothing Then
			DsPartDialogHelperUtilities.PopulateSoftwareTags(SoftwareTagComboBox, PointType, mvarDsGlobals)
		End If
	End Sub

   ''''''''''''''''''''''''''''''''''''''''''
   '   Properties
   ''''''''''''''''''''''''''''''''''''''''''
   Public Property PartPropertiesForm() As frmDsPartProperties
      Get
         Return mvarPartPropertiesForm
      End Get
      Set(ByVal Value As frmDsPartProperties)
         mvarPartPropertiesForm = Value
			mvarShape = Value.Shape
      End Set
   End Property

	Public Property Shape() As DsShape
		Get
			Return mvarShape
		End Get
		Set(ByVal Value As DsShape)
			mvarShape = Value
		End Set
	End Property

   Public Property IoPointFieldsContainer() As Control
      Get
         Return mvarIoPointFieldsContainer
      End Get
      Set(ByVal Value As Control)
         mvarIoPointFieldsContainer = Value
      End Set
   End Property

	Public Property SoftwareTagComboBox() As ComboBox
		Get
			Return mvarSoftwareTagComboBox
		End Get
		Set(ByVal Value As ComboBox)
			mvarSoftwareTagComboBox = Value
		End Set
	End Property

	Public Property DeviceComboBox() As ComboBox
		Get
			Return mvarDeviceComboBox
		End Get
		Set(ByVal Value As ComboBox)
         mvarDeviceComboBox = Value
         If Not mvarDeviceComboBox Is Nothing Then AddHandler mvarDeviceComboBox.SelectedIndexChanged, AddressOf cbxDevice_SelectedIndexChanged
		End Set
	End Property

	Public Property PointP1ComboBox() As ComboBox
		Get
			Return mvarPointP1ComboBox
		End Get
		Set(ByVal Value As ComboBox)
         mvarPointP1ComboBox = Value
         If Not mvarPointP1ComboBox Is Nothing Then AddHandler mvarPointP1ComboBox.SelectedIndexChanged, AddressOf cbxPointP1_SelectedIndexChanged
		End Set
	End Property

	Public Property PointP2ComboBox() As ComboBox
		Get
			Return mvarPointP2ComboBox
		End Get
		Set(ByVal Value As ComboBox)
			mvarPointP2ComboBox = Value
		End Set
	End Property

	''' <summary>
	''' Setting an unchanged value, or an empty one, leaves the lists alone; a new non-empty type
	''' refills both the device and the software tag lists.
	''' </summary>
	Public Property PointType() As String
		Get
			Return mvarPointType
		End Get
		Set(ByVal Value As String)
			If Value <> mvarPointType Then
				mvarPointType = Value
				If Value <> String.Empty Then
					UpdateDeviceCombobox()
					UpdateSoftwareTagCombobox()
				End If
			End If
		End Set
	End Property

	''''''''''''''''''''''''''''''''''''''''''
	'''''	Copy values between dialog fields and the shape
	''''''''''''''''''''''''''''''''''''''''''
	Public Sub LoadValuesFromShape()
		If Not SoftwareTagComboBox Is Nothing Then Windows.Forms.SwComboBox.SetText(SoftwareTagComboBox, Shape.GetCellStringValue(SoftwareTagCellName))
		If Not DeviceComboBox Is Nothing Then Windows.Forms.SwComboBox.SetText(DeviceComboBox, Shape.GetCellStringValue(DeviceCellName))
		If Not PointP1ComboBox Is Nothing Then Windows.Forms.SwComboBox.SetText(PointP1ComboBox, Shape.GetCellStringValue(PointP1CellName))
		If Not PointP2ComboBox Is Nothing Then Windows.Forms.SwComboBox.SetText(PointP2ComboBox, Shape.GetCellStringValue(PointP2CellName))
	End Sub

	Public Sub SaveValuesToShape()
		' The point type is written in every case, whereas box values are written only for boxes
		' that exist.
		Shape.SetCellStringValue(PointTypeCellName, PointType)
		If Not SoftwareTagComboBox Is Nothing Then Shape.SetCellStringValue(SoftwareTagCellName, SoftwareTagComboBox.Text)
		If Not DeviceComboBox Is Nothing Then Shape.SetCellStringValue(DeviceCellName, DeviceComboBox.Text)
		If Not PointP1ComboBox Is Nothing Then Shape.SetCellStringValue(PointP1CellName, PointP1ComboBox.Text)
		If Not PointP2ComboBox Is Nothing Then Shape.SetCellStringValue(PointP2CellName, PointP2ComboBox.Text)
	End Sub

	''''''''''''''''''''''''''''''''''''''''''''''
	'''''	Event Handlers
	''''''''''''''''''''''''''''''''''''''''''''''
	Private Sub cbxDevice_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
		' Refills the P1 and P2 lists from the chosen device's data field for the current point
		' type.
		DsPartDialogHelperUtilities.PopulateP1P2(PointP1ComboBox, PointP2ComboBox, DeviceComboBox.Text, PointType, CType(Shape.Shape, Microsoft.Office.Interop.Visio.Shape).Document)
	End Sub

	Private Sub cbxPointP1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
		' PopulateP1P2 fills P1 and P2 in parallel pairs, so the same index picks the partner
		' entry; an index of -1 or empty text leaves P2 unchanged.
		If PointP1ComboBox.Text <> String.Empty AndAlso PointP1ComboBox.SelectedIndex <> -1 Then
			PointP2ComboBox.SelectedIndex = PointP1ComboBox.SelectedIndex
		End If
	End Sub
End Class
