' Edits one numbered power connection of a shape, made up of four corner labels, an extra label
' and a hide flag. Initialize binds the control to a form, a shape and a connection number.
' LoadValuesFromShape copies those shape cells into the controls, and SaveValuesToShape writes
' them back. Cell names are built from PowerNumber, so it must be set before either call.
Imports Aldenor.Data
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.OleDb

Imports Microsoft.Office.Interop.Excel


Public Class uctDsPartPropertiesPowerConnections


    ''' <summary>
    ''' The form is assigned before the shape because the PartPropertiesForm setter copies the
    ''' form's shape, so assigning shp afterwards makes the passed shape win.
    ''' </summary>
    Public Sub Initialize(ByVal frmDsPartProperties As frmDsPartProperties, ByVal shp As DsShape, ByVal dsGlobals As DsGlobals, ByVal intPowerNumber As Integer)
        Me.PartPropertiesForm = frmDsPartProperties
        Me.Shape = shp
        Me.mvarDsGlobals = dsGlobals
        Me.PowerNumber = intPowerNumber
    End Sub

    Private mvarPartPropertiesForm As frmDsPartProperties
    Public Property PartPropertiesForm() As frmDsPartProperties
        Get
            Return mvarPartPropertiesForm
        End Get
        Set(ByVal Value As frmDsPartProperties)
            mvarPartPropertiesForm = Value
            ' A Nothing form leaves the current shape unchanged.
            If Not Value Is Nothing Then
                mvarShape = Value.Shape
            End If
        End Set
    End Property
    Private mvarShape As DsShape
    Public Property Shape() As DsShape
        Get
            Return mvarShape
        End Get
        Set(ByVal Value As DsShape)
            mvarShape = Value
        End Set
    End Property
    Private mvarDsGlobals As DsGlobals
    Public PowerNumber As Integer

    Public Sub LoadValuesFromShape()
        ' Text box suffixes give row then column: 11 upper left, 12 upper right, 21 lower left, 22
        ' lower right, 31 extra.
        Me.txtPower_11.Text = shape.GetCellStringValue(DsCellNames.PowerConnections.PowerUpperLeft(Me.PowerNumber))
        Me.txtPower_12.Text = shape.GetCellStringValue(DsCellNames.PowerConnections.PowerUpperRight(Me.PowerNumber))
        Me.txtPower_21.Text = shape.GetCellStringValue(DsCellNames.PowerConnections.PowerLowerLeft(Me.PowerNumber))
        Me.txtPower_22.Text = shape.GetCellStringValue(DsCellNames.PowerConnections.PowerLowerRight(Me.PowerNumber))
        Me.txtPower_31.Text = shape.GetCellStringValue(DsCellNames.PowerConnections.PowerExtra(Me.PowerNumber))
        Me.chkPowerHide.Checked = shape.GetCellBooleanValue(DsCellNames.PowerConnections.PowerHide(Me.PowerNumber))
    End Sub

    Public Sub SaveValuesToShape()
        ' Each control writes to the same cell it was loaded from, so this mapping must stay
        ' matched with LoadValuesFromShape.
        shape.SetCellStringValue(DsCellNames.PowerConnections.PowerUpperLeft(Me.PowerNumber), Me.txtPower_11.Text)
        shape.SetCellStringValue(DsCellNames.PowerConnections.PowerUpperRight(Me.PowerNumber), Me.txtPower_12.Text)
        shape.SetCellStringValue(DsCellNames.PowerConnections.PowerLowerLeft(Me.PowerNumber), Me.txtPower_21.Text)
        shape.SetCellStringValue(DsCellNames.PowerConnections.PowerLowerRight(Me.PowerNumber), Me.txtPower_22.Text)
        shape.SetCellStringValue(DsCellNames.PowerConnections.PowerExtra(Me.PowerNumber), Me.txtPower_31.Text)
        shape.SetCellBooleanValue(DsCellNames.PowerConnections.PowerHide(Me.PowerNumber), Me.chkPowerHide.Checked)
    End Sub

End Class
