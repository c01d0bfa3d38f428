' A Windows Forms part-selector control for retrofits: it always reports the RetroFit selection
' type and, outside the designer, sets itself up when it loads. Load calls LoadRegion, which fills
' every drop-down with fixed choices, empties the retrofit preselection group, looks up that
' group's table for the current region, and then clears all selections. Two radio-button handlers
' choose between the damper-actuator groups and the valve groups by enabling one pair of group
' boxes and disabling the other.
Option Explicit On

Imports Aldenor.Data
Imports System.Data.SqlClient
Imports Aldenor.UI
Imports Aldenor.Dalvirix.Data

Public Class uctDamperActuatorRetrofitPartSelection
    Inherits DalvirixPartSelector

    ''' <summary>
    ''' Returns a constant, so every instance reports RetroFit whatever its state.
    ''' </summary>
    Public Overrides ReadOnly Property PartSelectionType() As DalvirixPartSelectionType
        Get
            Return DalvirixPartSelectionType.RetroFit
        End Get
    End Property

    Private Sub uctDamperActuatorRetrofit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The DesignMode check keeps the list filling and region lookup from running while the
        ' control is hosted in the forms designer.
        If Not Me.DesignMode Then LoadRegion()
    End Sub

    Private Sub LoadRegion()

        ' Order matters: ConfigureApplicationMode runs last so that the lists filled here end with
        ' no selected item and the text box set here ends empty.
        InitializeDropDowns()
        InitializeDamperActuatorRetrofitPreselection()
        ConfigureApplicationMode()


    End Sub

    Sub InitializeDropDowns()
        ' Items.Add appends, so each call adds another full copy of these entries; LoadRegion is
        ' the only caller shown.
        With cbxDamperActuatorManufacturer.Items
            .Add("Manufacturer 1")
            .Add("Manufacturer 2")
            .Add("Manufacturer 3")
            .Add("Manufacturer 4")
        End With

        With cbxActuatorModelNumber.Items
            .Add("Model 1001")
            .Add("Model 1002")
            .Add("Model 1003")
            .Add("Model 1004")
        End With

        With cbxValveType.Items
            .Add("Globe")
            .Add("Butterfly")
            .Add("Ball")
        End With

        With cbxValveManufacturer.Items
            .Add("Manufacturer 1")
            .Add("Manufacturer 2")
            .Add("Manufacturer 3")
            .Add("Manufacturer 4")
        End With

        With cbxValveModelNumber.Items
            .Add("Model 1001")
            .Add("Model 1002")
            .Add("Model 1003")
            .Add("Model 1004")
        End With

        With cbxValveSize.Items
            .Add("Small")
            .Add("Medium")
            .Add("Large")
            .Add("Super")
        End With

        With cbxCloseOffPressure.Items
            .Add("Low")
            .Add("Medium")
            .Add("High")
            .Add("Head for the Hills!")
        End With

        txtValveDescAndConfig.Text = " "

        With cbxNominalVoltage.Items
            .Add("24 VAC/VDC")
            .Add("120 VAC")
            .Add("230 VAC")
        End With

        With cbxAuxilliarySwitch.Items
            .Add("No switch")
            .Add("1x SPDT")
            .Add("2x SPDT")
        End With

        With cbxControlSignal.Items
            .Add("On/Off")
            .Add("Floating")
            .Add("2-10 VDC")
            .Add("MFT")
            .Add("135 OHM")
            .Add("Phase Cut")
            .Add("Economizer")
        End With

        With cbxType.Items
            .Add("Rotary, 95 deg rotation")
            .Add("Linear, Fail Stem UP")
            .Add("Linear, Fail Stem DOWN")
        End With

    End Sub

    ''' <summary>
    ''' Clears the retrofit preselection group and looks up the retrofit preselection table for the current region.
    ''' </summary>
    Sub InitializeDamperActuatorRetrofitPreselection()

        ' Removes every child control of the group box, so the preselection group starts empty.
        Me.grpDamperActuatorRetrofitTypes.Controls.Clear()

        ' The path is the application folder plus Resources and a region subfolder: the AM region
        ' gives Resources\AM\, and any other region gives Resources\EU\.
        Dim filepath As String = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash() & "Resources\"
        If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
            filepath += "AM\"
        Else
            filepath += "EU\"
        End If

        ' The table is found by the name RetrofitPreselect together with the current region.
        Dim ltDamperActuatorRetrofit As LookUpTable = LookUpTableDictionary.FindLookUpTable("RetrofitPreselect", DalvirixGlobals.Current.Region)

    End Sub
    ''' <summary>
    ''' A SelectedIndex of -1 leaves a combo box with its items but no selection; the optional flag
    ''' changes nothing in this body.
    ''' </summary>
    Sub ConfigureApplicationMode(Optional ByVal boolPressureIndependentChanged As Boolean = False)

        cbxDamperActuatorManufacturer.SelectedIndex = -1
        cbxActuatorModelNumber.SelectedIndex = -1

        cbxValveType.SelectedIndex = -1
        cbxValveManufacturer.SelectedIndex = -1

        cbxValveModelNumber.SelectedIndex = -1
        cbxValveSize.SelectedIndex = -1
        cbxCloseOffPressure.SelectedIndex = -1

        ' Replaces the single space set during list filling, leaving the box empty.
        txtValveDescAndConfig.Text = ""

        cbxNominalVoltage.SelectedIndex = -1
        cbxAuxilliarySwitch.SelectedIndex = -1
        cbxControlSignal.SelectedIndex = -1
        cbxType.SelectedIndex = -1

    End Sub


    Private Sub chk_Checked(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' This override and the next two have empty bodies, so editing a schedule row, cancelling that
    ''' edit and clearing filters do nothing here.
    ''' </summary>
    Public Overrides Sub EditScheduleRow(ByVal sRow As ScheduleRow)

    End Sub

    Public Overrides Sub CancelEditScheduleRow()

    End Sub

    Public Overrides Sub ClearFormFilters()

    End Sub

    Private Sub radDamperActuatorRetrofit_Checked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Acts only when the sender becomes checked, so the unchecking event of the other radio
        ' button does not undo this change; a sender that is not a RadioButton makes CType throw.
        If CType(sender, RadioButton).Checked Then

            Me.grpDamperActuatorApplication.Enabled = True
            Me.grpDamperActuatorSelection.Enabled = True
            Me.grpValveAccessoryAndLinkageSelection.Enabled = False
            Me.grpValveApplication.Enabled = False
        End If
    End Sub

    Private Sub radValveRetrofit_Checked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This mirrors the damper handler: the valve groups are enabled and the damper-actuator
        ' groups are disabled.
        If CType(sender, RadioButton).Checked Then

            Me.grpDamperActuatorApplication.Enabled = False
            Me.grpDamperActuatorSelection.Enabled = False
            Me.grpValveAccessoryAndLinkageSelection.Enabled = True
            Me.grpValveApplication.Enabled = True
        End If
    End Sub
End Class
