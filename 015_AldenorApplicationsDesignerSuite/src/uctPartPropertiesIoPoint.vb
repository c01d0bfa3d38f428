''' <summary>
''' An embedded editor for a part's I/O point fields: software tag, device and the P1 and P2 points,
''' each stored in a named shape cell. Initialize binds it to the form, shape and globals and fills
''' the device and tag lists. Setting PointType refills those lists for the new type, and choosing a
''' device refills P1 and P2. LoadValuesFromShape and SaveValuesToShape move the field values
''' between the combo boxes and the shape's cells.
''' </summary>
Public Class uctPartPropertiesIoPoint

    Private mvarPartPropertiesForm As Aldenor.Applications.DesignerSuite.frmDsPartProperties
    Private mvarShape As Aldenor.Applications.DesignerSuite.DsShape
    Private mvarDsGlobals As Aldenor.Applications.DesignerSuite.DsGlobals
    Private mvarPointType As String

    ''' <summary>
    ''' These cell names are public fields, so a caller can point the control at other cells before
    ''' loading or saving.
    ''' </summary>
    Public PointTypeCellName As String = "Prop.P19"
    Public SoftwareTagCellName As String = "Prop.P16"
    Public DeviceCellName As String = "Prop.P15"
    Public PointP1CellName As String = "Prop.P17"
    Public PointP2CellName As String = "Prop.P18"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The form setter also copies the form's shape, but the next line replaces it with the shp
    ''' argument. The lists are filled using whatever PointType holds at this moment, which may
    ''' still be empty.
    ''' </summary>
    Public Sub Initialize(ByVal frmDsPartProperties As Aldenor.Applications.DesignerSuite.frmDsPartProperties, ByVal shp As Aldenor.Applications.DesignerSuite.DsShape, ByVal dsGlobals As Aldenor.Applications.DesignerSuite.DsGlobals)
        Me.PartPropertiesForm = frmDsPartProperties
        Me.Shape = shp
        Me.mvarDsGlobals = dsGlobals
        UpdateDeviceCombobox()
        UpdateSoftwareTagCombobox()
    End Sub
    Private Sub UpdateDeviceCombobox()

        ' The current text is kept so the chosen device can be put back after the list is
        ' refilled.
        Dim strDevice As String = Me.cbxDevice.Text

        If Not Me.cbxDevice Is Nothing Then
            DsPartDialogHelperUtilities.PopulatePtDeviceNames(Me.cbxDevice, Me.PointType, Me.Shape.Shape.Document)
        End If

        If strDevice <> String.Empty Then
            Call Aldenor.Windows.Forms.SwComboBox.SetText(Me.cbxDevice, strDevice)
        End If
    End Sub
    Private Sub UpdateSoftwareTagCombobox()
        If Not Me.cbxSoftwareTag Is Nothing Then
            DsPartDialogHelperUtilities.PopulateSoftwareTags(Me.cbxSoftwareTag, Me.PointType, Me.mvarDsGlobals)
        End If
    End Sub

    Public Property PartPropertiesForm() As Aldenor.Applications.DesignerSuite.frmDsPartProperties
        Get
            PartPropertiesForm = mvarPartPropertiesForm
        End Get
        Set(ByVal Value As Aldenor.Applications.DesignerSuite.frmDsPartProperties)
            mvarPartPropertiesForm = Value
            If Not Value Is Nothing Then
                mvarShape = Value.Shape
            End If

        End Set
    End Property
    Public Property Shape() As Aldenor.Applications.DesignerSuite.DsShape
        Get
            Shape = Me.mvarShape
        End Get
        Set(ByVal Value As Aldenor.Applications.DesignerSuite.DsShape)
            Me.mvarShape = Value
        End Set
    End Property
    Public Property PointType() As String
        Get
            PointType = Me.mvarPointType
        End Get
        Set(ByVal Value As String)
            ' The lists are refilled only when the value changes to a non-empty type. Setting the
            ' same type again does nothing, and setting an empty type clears the stored type but
            ' leaves the lists as they are.
            Dim blnUpdate As Boolean = (Value <> Me.mvarPointType)
            If blnUpdate Then
                mvarPointType = Value
                blnUpdate = (Value <> String.Empty)
                If blnUpdate Then
                    UpdateDeviceCombobox()
                    UpdateSoftwareTagCombobox()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Device is set before P1 and P2. If setting it changes the selection, the P1 and P2 lists are
    ''' refilled first, and the stored points are then applied to the new lists.
    ''' </summary>
    Public Sub LoadValuesFromShape()
        Call Aldenor.Windows.Forms.SwComboBox.SetText(Me.cbxSoftwareTag, Me.Shape.GetCellStringValue(SoftwareTagCellName))
        Call Aldenor.Windows.Forms.SwComboBox.SetText(Me.cbxDevice, Me.Shape.GetCellStringValue(DeviceCellName))
        Call Aldenor.Windows.Forms.SwComboBox.SetText(Me.cbxPointP1, Me.Shape.GetCellStringValue(PointP1CellName))
        Call Aldenor.Windows.Forms.SwComboBox.SetText(Me.cbxPointP2, Me.Shape.GetCellStringValue(PointP2CellName))
    End Sub
    Public Sub SaveValuesToShape()
        ' The point type comes from the PointType property, not from a combo box.
        Me.Shape.SetCellStringValue(PointTypeCellName, Me.PointType)
        Me.Shape.SetCellStringValue(SoftwareTagCellName, Me.cbxSoftwareTag.Text)
        Me.Shape.SetCellStringValue(DeviceCellName, Me.cbxDevice.Text)
        Me.Shape.SetCellStringValue(PointP1CellName, Me.cbxPointP1.Text)
        Me.Shape.SetCellStringValue(PointP2CellName, Me.cbxPointP2.Text)
    End Sub

    Private Sub cbxDevice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxDevice.SelectedIndexChanged
        ' Refills the P1 and P2 lists for the selected device and the current point type.
        DsPartDialogHelperUtilities.PopulateP1P2(Me.cbxPointP1, Me.cbxPointP2, Me.cbxDevice.Text, Me.PointType, Me.Shape.Shape.Document)
    End Sub

    Private Sub cbxPointP1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxPointP1.SelectedIndexChanged
        ' P1 and P2 are paired by index, so choosing P1 moves P2 to the same position. Text typed
        ' into P1 that is not in its list (index -1) leaves P2 unchanged.
        If Me.cbxPointP1.Text <> String.Empty AndAlso Me.cbxPointP1.SelectedIndex <> -1 Then
            Me.cbxPointP2.SelectedIndex = Me.cbxPointP1.SelectedIndex
        End If
    End Sub
End Class
