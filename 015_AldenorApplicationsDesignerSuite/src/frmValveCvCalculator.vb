' Computes a valve flow coefficient (Cv) from a chosen source medium, a flow and pressures, shows
' it in txtCalcCv and exposes it through the Cv property. Every calculation reads only the
' imperial text boxes. Each metric twin converts into its imperial partner when validated, and the
' imperial box converts back the same way. TextChanged handlers chain the work: the target amount
' and temperature boxes run CalculateBasicValues, which writes a flow into txtFlowGPM or
' txtFlowHR, whose own TextChanged then runs CalculateCv. The two combo boxes decide which inputs
' are visible, while CheckForErrors colors labels red and stops CalculateCv whenever any checked
' box holds a negative or non-numeric value. Initialize must run once before use to fill the
' source list and seed default pressures.
Imports Aldenor.Types

Public Class frmValveCvCalculator

''' <summary>
''' Reads the result back from txtCalcCv rather than from a stored field, with 0 passed to
''' SwDouble.Parse as its second argument. It therefore returns whatever the last calculation or
''' reset wrote there, or the earlier value left in place when CheckForErrors stopped a
''' recalculation.
''' </summary>
Public ReadOnly Property Cv() As Double
    Get
        Return Aldenor.Types.SwDouble.Parse(txtCalcCv.Text, 0)
    End Get
End Property

''' <summary>
''' Delegates to Initialize. Because Initialize is public and guarded, a caller can run it before
''' the form is shown, and this load-time call then does nothing.
''' </summary>
Private Sub frmValveCvCalculator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Initialize()
End Sub

Dim fcboTarget As Boolean
''' <summary>
''' Set only at the end of Initialize, so a second call neither adds the source items again nor
''' shifts the tagged controls a second time.
''' </summary>
Dim mboolInitialized As Boolean
''' <summary>
''' Runs once per form instance: seeds the source list and default pressures, then raises tagged
''' controls by the distance between the two flow labels.
''' </summary>
Public Sub Initialize()
    If mboolInitialized = True Then Exit Sub
        ' These four strings double as keys: every Select Case and If in the form compares against
        ' these exact texts, so changing one here means changing every comparison.
        cboSource.Items.Add("Hot Water")
        cboSource.Items.Add("Chilled Water")
        cboSource.Items.Add("Steam")
        cboSource.Items.Add("Heat Exchanger (Steam to Water)")
        ' Order matters. Selecting source index 0 raises cboSource_SelectedIndexChanged, which
        ' builds the target list, and only after that can cboTarget.SelectedIndex be set to 0
        ' without going out of range.
        cboSource.SelectedIndex = 0
        cboTarget.SelectedIndex = 0
        txtPressureDrop.Text = "5"
        ' Setting the inlet to 5 fires txtInletPressure_TextChanged, which sets the outlet to 20%
        ' of it (1.0) and runs CheckForErrors and CalculateCv.
        txtInletPressure.Text = "5"
    Dim objControl As Control, iMoveValue As Integer
    ' iMoveValue is the vertical distance from the lb/hr flow label down to the GPM flow label;
    ' with Tops of 64 and 40, tagged controls move up 24 pixels. Only direct children of
    ' grpFlowPressureDrop are scanned, and untagged controls are skipped.
    iMoveValue = lblFlowGPM.Top - lblFlowHr.Top
    For Each objControl In grpFlowPressureDrop.Controls
        If CStr(objControl.Tag) = "ControlToMoveUp" Then
            objControl.Top -= iMoveValue
        End If
    Next
    mboolInitialized = True
End Sub

''' <summary>
''' The pattern "0.0##" is in .NET custom numeric format syntax, which keeps one to three decimals,
''' so 1 reads as 1.0 and 0.6309 as 0.631. Every number the form displays goes through this
''' overload.
''' </summary>
Public Function FormatValue(ByVal dblValue As Double) As String
    Return SwDouble.Format(dblValue, "0.0##", False)
End Function

''' <summary>
''' Val reads only the leading numeric part of the text and always treats a period as the decimal
''' separator, so "12abc" becomes 12 and "abc" becomes 0.
''' </summary>
Public Function FormatValue(ByVal strValue As String) As String
    Return FormatValue(Val(strValue))
End Function

''' <summary>
''' Reached from the IIf calls in CalculateBasicValues, because IIf returns Object. The value is
''' converted to String and then read with Val, so an Integer 0 from IIf comes back as 0.
''' </summary>
Public Function FormatValue(ByVal objValue As Object) As String
    Return FormatValue(CType(objValue, String))
End Function

''' <summary>
''' Picks the flow and pressure inputs for the selected source. Water sources show a GPM flow and a
''' pressure drop, while steam sources show a lb/hr flow plus inlet and outlet pressures. opbEnglish
''' decides whether the imperial or the metric box is shown, and the other system's boxes are
''' hidden, so a box and its metric twin are never both visible. Captions are rewritten in every
''' branch, so they match the unit system even while hidden. Any other source text, such as an empty
''' one, hides everything.
''' </summary>
Private Sub ShowHideBasicControls()

    Select Case cboSource.Text
        Case "Hot Water"
            lblFlowGPM.Visible = True
            lblFlowHr.Visible = False
            lblFlowGPM.Text = SwString.IIf(opbEnglish.Checked = True, "GPM Flow:", "L/s Flow:")
            lblFlowHr.Text = SwString.IIf(opbEnglish.Checked = True, "#HR Flow:", "KG/s Flow:")
            lblPressureDrop.Visible = True
            lblInletPressure.Visible = False
            lblOutletPressure.Visible = False
            If opbEnglish.Checked = True Then
                txtFlowGPM.Visible = True
                txtFlowHR.Visible = False
                txtPressureDrop.Visible = True
                txtInletPressure.Visible = False
                txtOutletPressure.Visible = False
                txtFlowLs.Visible = False
                txtFlowKGs.Visible = False
                txtPressureDropM.Visible = False
                txtInletPressureM.Visible = False
                txtOutletPressureM.Visible = False
            Else
                txtFlowLs.Visible = True
                txtFlowKGs.Visible = False
                txtPressureDropM.Visible = True
                txtInletPressureM.Visible = False
                txtOutletPressureM.Visible = False
                txtFlowGPM.Visible = False
                txtFlowHR.Visible = False
                txtPressureDrop.Visible = False
                txtInletPressure.Visible = False
                txtOutletPressure.Visible = False
            End If
        Case "Chilled Water"
            lblFlowGPM.Visible = True
            lblFlowHr.Visible = False
            lblFlowGPM.Text = SwString.IIf(opbEnglish.Checked = True, "GPM Flow:", "L/s Flow:")
            lblFlowHr.Text = SwString.IIf(opbEnglish.Checked = True, "#HR Flow:", "KG/s Flow:")
            lblPressureDrop.Visible = True
            lblInletPressure.Visible = False
            lblOutletPressure.Visible = False
            If opbEnglish.Checked = True Then
                txtFlowGPM.Visible = True
                txtFlowHR.Visible = False
                txtPressureDrop.Visible = True
                txtInletPressure.Visible = False
                txtOutletPressure.Visible = False
                txtFlowLs.Visible = False
                txtFlowKGs.Visible = False
                txtPressureDropM.Visible = False
                txtInletPressureM.Visible = False
                txtOutletPressureM.Visible = False
            Else
                txtFlowLs.Visible = True
                txtFlowKGs.Visible = False
                txtPressureDropM.Visible = True
                txtInletPressureM.Visible = False
                txtOutletPressureM.Visible = False
                txtFlowGPM.Visible = False
                txtFlowHR.Visible = False
                txtPressureDrop.Visible = False
                txtInletPressure.Visible = False
                txtOutletPressure.Visible = False
            End If
        Case "Steam"
            lblFlowGPM.Visible = False
            lblFlowHr.Visible = True
            lblFlowGPM.Text = SwString.IIf(opbEnglish.Checked = True, "GPM Flow:", "L/s Flow:")
            lblFlowHr.Text = SwString.IIf(opbEnglish.Checked = True, "#HR Flow:", "KG/s Flow:")
            lblPressureDrop.Visible = False
            lblInletPressure.Visible = True
            lblOutletPressure.Visible = True
            If opbEnglish.Checked = True Then
                txtFlowGPM.Visible = False
                txtFlowHR.Visible = True
                txtPressureDrop.Visible = False
                txtInletPressure.Visible = True
                txtOutletPressure.Visible = True
                txtFlowLs.Visible = False
                txtFlowKGs.Visible = False
                txtPressureDropM.Visible = False
                txtInletPressureM.Visible = False
                txtOutletPressureM.Visible = False
            Else
                txtFlowLs.Visible = False
                txtFlowKGs.Visible = True
                txtPressureDropM.Visible = False
                txtInletPressureM.Visible = True
                txtOutletPressureM.Visible = True
                txtFlowGPM.Visible = False
                txtFlowHR.Visible = False
                txtPressureDrop.Visible = False
                txtInletPressure.Visible = False
                txtOutletPressure.Visible = False
            End If
        Case "Heat Exchanger (Steam to Water)"
            lblFlowGPM.Visible = False
            lblFlowHr.Visible = True
            lblFlowGPM.Text = SwString.IIf(opbEnglish.Checked = True, "GPM Flow:", "L/s Flow:")
            lblFlowHr.Text = SwString.IIf(opbEnglish.Checked = True, "#HR Flow:", "KG/s Flow:")
            lblPressureDrop.Visible = False
            lblInletPressure.Visible = True
            lblOutletPressure.Visible = True
            If opbEnglish.Checked = True Then
                txtFlowGPM.Visible = False
                txtFlowHR.Visible = True
                txtPressureDrop.Visible = False
                txtInletPressure.Visible = True
                txtOutletPressure.Visible = True
                txtFlowLs.Visible = False
                txtFlowKGs.Visible = False
                txtPressureDropM.Visible = False
                txtInletPressureM.Visible = False
                txtOutletPressureM.Visible = False
            Else
                txtFlowLs.Visible = False
                txtFlowKGs.Visible = True
                txtPressureDropM.Visible = False
                txtInletPressureM.Visible = True
                txtOutletPressureM.Visible = True
                txtFlowGPM.Visible = False
                txtFlowHR.Visible = False
                txtPressureDrop.Visible = False
                txtInletPressure.Visible = False
                txtOutletPressure.Visible = False
            End If
        Case Else
            lblFlowGPM.Visible = False
            lblFlowHr.Visible = False
            lblFlowGPM.Text = SwString.IIf(opbEnglish.Checked = True, "GPM Flow:", "L/s Flow:")
            lblFlowHr.Text = SwString.IIf(opbEnglish.Checked = True, "#HR Flow:", "KG/s Flow:")
            lblPressureDrop.Visible = False
            lblInletPressure.Visible = False
            lblOutletPressure.Visible = False
            txtFlowGPM.Visible = False
            txtFlowHR.Visible = False
            txtPressureDrop.Visible = False
            txtInletPressure.Visible = False
            txtOutletPressure.Visible = False
            txtFlowLs.Visible = False
            txtFlowKGs.Visible = False
            txtPressureDropM.Visible = False
            txtInletPressureM.Visible = False
            txtOutletPressureM.Visible = False
    End Select
End Sub

''' <summary>
''' Chooses the extra inputs for CalculateBasicValues from the target and the source. txtAdv1 holds
''' the target amount (GPM, BTU/HR, CFM or MBH), and the water and air rows hold inlet and outlet
''' values. With a GPM or LBS/HR target, only the heat exchanger shows extra inputs. As in
''' ShowHideBasicControls, opbEnglish decides which box of each imperial/metric pair is shown.
''' </summary>
Private Sub ShowHideAdvancedControls()

    Select Case cboTarget.Text
        Case "GPM", "LBS/HR"
            ' A heat exchanger takes its water-side GPM and the water inlet and outlet
            ' temperatures, from which CalculateBasicValues derives the steam lb/hr.
            If cboSource.Text = "Heat Exchanger (Steam to Water)" Then
                lblAdv1.Visible = True
                lblAdv1.Text = SwString.IIf(opbEnglish.Checked = True, "GPM:", "L/s:")
                lblWaterTemp.Visible = True
                lblWaterTemp.Text = "Water Temp:"
                lblAirTemp.Visible = False
                lblAirTemp.Text = "Air Temp:"
                lblInlet.Visible = True
                lblOutlet.Visible = True
                If opbEnglish.Checked Then
                    txtAdv1.Visible = True
                    txtWaterInlet.Visible = True
                    txtWaterOutlet.Visible = True
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                    txtAdv1M.Visible = False
                    txtWaterInletM.Visible = False
                    txtWaterOutletM.Visible = False
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                Else
                    txtAdv1M.Visible = True
                    txtWaterInletM.Visible = True
                    txtWaterOutletM.Visible = True
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                    txtAdv1.Visible = False
                    txtWaterInlet.Visible = False
                    txtWaterOutlet.Visible = False
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                End If
            Else
                lblAdv1.Visible = False
                lblAdv1.Text = ""
                lblWaterTemp.Visible = False
                lblWaterTemp.Text = "Water Temp:"
                lblAirTemp.Visible = False
                lblAirTemp.Text = "Air Temp:"
                lblInlet.Visible = False
                lblOutlet.Visible = False
                If opbEnglish.Checked Then
                    txtAdv1.Visible = False
                    txtWaterInlet.Visible = False
                    txtWaterOutlet.Visible = False
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                    txtAdv1M.Visible = False
                    txtWaterInletM.Visible = False
                    txtWaterOutletM.Visible = False
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                Else
                    txtAdv1M.Visible = False
                    txtWaterInletM.Visible = False
                    txtWaterOutletM.Visible = False
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                    txtAdv1.Visible = False
                    txtWaterInlet.Visible = False
                    txtWaterOutlet.Visible = False
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                End If
            End If
        Case "BTU"
            ' Steam sources need only the BTU/HR or kW figure, while water sources also need the
            ' water inlet and outlet temperatures.
            If cboSource.Text = "Steam" Or cboSource.Text = "Heat Exchanger (Steam to Water)" Then
                lblAdv1.Visible = True
                lblAdv1.Text = SwString.IIf(opbEnglish.Checked = True, "BTU/HR:", "kW:")
                lblWaterTemp.Visible = False
                lblWaterTemp.Text = "Water Temp:"
                lblAirTemp.Visible = False
                lblAirTemp.Text = "Air Temp:"
                lblInlet.Visible = False
                lblOutlet.Visible = False
                If opbEnglish.Checked Then
                    txtAdv1.Visible = True
                    txtWaterInlet.Visible = False
                    txtWaterOutlet.Visible = False
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                    txtAdv1M.Visible = False
                    txtWaterInletM.Visible = False
                    txtWaterOutletM.Visible = False
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                Else
                    txtAdv1M.Visible = True
                    txtWaterInletM.Visible = False
                    txtWaterOutletM.Visible = False
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                    txtAdv1.Visible = False
                    txtWaterInlet.Visible = False
                    txtWaterOutlet.Visible = False
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                End If
            Else
                lblAdv1.Visible = True
                lblAdv1.Text = SwString.IIf(opbEnglish.Checked = True, "BTU/HR:", "kW:")
                lblWaterTemp.Visible = True
                lblWaterTemp.Text = "Water Temp:"
                lblAirTemp.Visible = False
                lblAirTemp.Text = "Air Temp:"
                lblInlet.Visible = True
                lblOutlet.Visible = True
                If opbEnglish.Checked Then
                    txtAdv1.Visible = True
                    txtWaterInlet.Visible = True
                    txtWaterOutlet.Visible = True
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                    txtAdv1M.Visible = False
                    txtWaterInletM.Visible = False
                    txtWaterOutletM.Visible = False
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                Else
                    txtAdv1M.Visible = True
                    txtWaterInletM.Visible = True
                    txtWaterOutletM.Visible = True
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                    txtAdv1.Visible = False
                    txtWaterInlet.Visible = False
                    txtWaterOutlet.Visible = False
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                End If
            End If
        Case "CFM"
            ' For steam sources the water row is relabeled "Air Temp:", so txtWaterInlet and
            ' txtWaterOutlet then carry the air temperatures that the steam CFM formula reads; the
            ' real air row stays hidden.
            If cboSource.Text = "Steam" Or cboSource.Text = "Heat Exchanger (Steam to Water)" Then
                lblAdv1.Visible = True
                lblAdv1.Text = SwString.IIf(opbEnglish.Checked = True, "CFM:", "L/s:")
                lblWaterTemp.Visible = True
                lblWaterTemp.Text = "Air Temp:"
                lblAirTemp.Visible = False
                lblAirTemp.Text = "Air Temp:"
                lblInlet.Visible = True
                lblOutlet.Visible = True
                If opbEnglish.Checked Then
                    txtAdv1.Visible = True
                    txtWaterInlet.Visible = True
                    txtWaterOutlet.Visible = True
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                    txtAdv1M.Visible = False
                    txtWaterInletM.Visible = False
                    txtWaterOutletM.Visible = False
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                Else
                    txtAdv1M.Visible = True
                    txtWaterInletM.Visible = True
                    txtWaterOutletM.Visible = True
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                    txtAdv1.Visible = False
                    txtWaterInlet.Visible = False
                    txtWaterOutlet.Visible = False
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                End If
            Else
                ' Chilled water relabels the air row "Air Enthalpy:", so txtAirInlet and
                ' txtAirOutlet carry enthalpies for the chilled-water CFM formula; hot water keeps
                ' "Air Temp:".
                If cboSource.Text = "Chilled Water" Then
                    lblAdv1.Visible = True
                    lblAdv1.Text = SwString.IIf(opbEnglish.Checked = True, "CFM:", "L/s:")
                    lblWaterTemp.Visible = True
                    lblWaterTemp.Text = "Water Temp:"
                    lblAirTemp.Visible = True
                    lblAirTemp.Text = "Air Enthalpy:"
                    lblInlet.Visible = True
                    lblOutlet.Visible = True
                    If opbEnglish.Checked Then
                        txtAdv1.Visible = True
                        txtWaterInlet.Visible = True
                        txtWaterOutlet.Visible = True
                        txtAirInlet.Visible = True
                        txtAirOutlet.Visible = True
                        txtAdv1M.Visible = False
                        txtWaterInletM.Visible = False
                        txtWaterOutletM.Visible = False
                        txtAirInletM.Visible = False
                        txtAirOutletM.Visible = False
                    Else
                        txtAdv1M.Visible = True
                        txtWaterInletM.Visible = True
                        txtWaterOutletM.Visible = True
                        txtAirInletM.Visible = True
                        txtAirOutletM.Visible = True
                        txtAdv1.Visible = False
                        txtWaterInlet.Visible = False
                        txtWaterOutlet.Visible = False
                        txtAirInlet.Visible = False
                        txtAirOutlet.Visible = False
                    End If
                Else
                    lblAdv1.Visible = True
                    lblAdv1.Text = SwString.IIf(opbEnglish.Checked = True, "CFM:", "L/s:")
                    lblWaterTemp.Visible = True
                    lblWaterTemp.Text = "Water Temp:"
                    lblAirTemp.Visible = True
                    lblAirTemp.Text = "Air Temp:"
                    lblInlet.Visible = True
                    lblOutlet.Visible = True
                    If opbEnglish.Checked Then
                        txtAdv1.Visible = True
                        txtWaterInlet.Visible = True
                        txtWaterOutlet.Visible = True
                        txtAirInlet.Visible = True
                        txtAirOutlet.Visible = True
                        txtAdv1M.Visible = False
                        txtWaterInletM.Visible = False
                        txtWaterOutletM.Visible = False
                        txtAirInletM.Visible = False
                        txtAirOutletM.Visible = False
                    Else
                        txtAdv1M.Visible = True
                        txtWaterInletM.Visible = True
                        txtWaterOutletM.Visible = True
                        txtAirInletM.Visible = True
                        txtAirOutletM.Visible = True
                        txtAdv1.Visible = False
                        txtWaterInlet.Visible = False
                        txtWaterOutlet.Visible = False
                        txtAirInlet.Visible = False
                        txtAirOutlet.Visible = False
                    End If
                End If
            End If
        Case "MBH"
            ' MBH uses the same layout as BTU, but its caption stays "MBH:" in both unit systems.
            If cboSource.Text = "Steam" Or cboSource.Text = "Heat Exchanger (Steam to Water)" Then
                lblAdv1.Visible = True
                lblAdv1.Text = "MBH:"
                lblWaterTemp.Visible = False
                lblWaterTemp.Text = "Water Temp:"
                lblAirTemp.Visible = False
                lblAirTemp.Text = "Air Temp:"
                lblInlet.Visible = False
                lblOutlet.Visible = False
                If opbEnglish.Checked Then
                    txtAdv1.Visible = True
                    txtWaterInlet.Visible = False
                    txtWaterOutlet.Visible = False
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                    txtAdv1M.Visible = False
                    txtWaterInletM.Visible = False
                    txtWaterOutletM.Visible = False
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                Else
                    txtAdv1M.Visible = True
                    txtWaterInletM.Visible = False
                    txtWaterOutletM.Visible = False
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                    txtAdv1.Visible = False
                    txtWaterInlet.Visible = False
                    txtWaterOutlet.Visible = False
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                End If
            Else
                lblAdv1.Visible = True
                lblAdv1.Text = "MBH:"
                lblWaterTemp.Visible = True
                lblWaterTemp.Text = "Water Temp:"
                lblAirTemp.Visible = False
                lblAirTemp.Text = "Air Temp:"
                lblInlet.Visible = True
                lblOutlet.Visible = True
                If opbEnglish.Checked Then
                    txtAdv1.Visible = True
                    txtWaterInlet.Visible = True
                    txtWaterOutlet.Visible = True
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                    txtAdv1M.Visible = False
                    txtWaterInletM.Visible = False
                    txtWaterOutletM.Visible = False
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                Else
                    txtAdv1M.Visible = True
                    txtWaterInletM.Visible = True
                    txtWaterOutletM.Visible = True
                    txtAirInletM.Visible = False
                    txtAirOutletM.Visible = False
                    txtAdv1.Visible = False
                    txtWaterInlet.Visible = False
                    txtWaterOutlet.Visible = False
                    txtAirInlet.Visible = False
                    txtAirOutlet.Visible = False
                End If
            End If
        ' Any target text not listed above hides every advanced input.
        Case Else
            lblAdv1.Visible = False
            lblAdv1.Text = ""
            lblWaterTemp.Visible = False
            lblWaterTemp.Text = "Water Temp:"
            lblAirTemp.Visible = False
            lblAirTemp.Text = "Air Temp:"
            lblInlet.Visible = False
            lblOutlet.Visible = False
            txtAdv1.Visible = False
            txtWaterInlet.Visible = False
            txtWaterOutlet.Visible = False
            txtAirInlet.Visible = False
            txtAirOutlet.Visible = False
            txtAdv1M.Visible = False
            txtWaterInletM.Visible = False
            txtWaterOutletM.Visible = False
            txtAirInletM.Visible = False
            txtAirOutletM.Visible = False
    End Select
End Sub

''' <summary>
''' Computes Cv from the imperial flow and pressure boxes and writes it to txtCalcCv; it is run by
''' the TextChanged handlers of those boxes. If CheckForErrors reports any bad value, even in a box
''' hidden for the current source, it returns before writing, and txtCalcCv keeps its previous
''' result.
''' </summary>
Private Sub CalculateCv()
    If CheckForErrors() Then Exit Sub
    ' For water, Cv = GPM / Sqrt(pressure drop); 10 GPM across 5 gives 4.4721. Both values must be
    ' above zero, or the result is "0".
    If cboSource.Text = "Hot Water" Or cboSource.Text = "Chilled Water" Then
        If Val(txtPressureDrop.Text) > 0 And Val(txtFlowGPM.Text) > 0 Then
            Dim dblPressure As Double
            dblPressure = Val(txtFlowGPM.Text) / Math.Sqrt(Val(txtPressureDrop.Text))
            ' Adding 0.005 before CLng rounds to hundredths with an upward bias: 4.4721 becomes
            ' 447.71, then 448, then 4.48, where plain rounding would give 4.47.
            dblPressure = CLng((dblPressure + 0.005) * 100) / 100
            txtCalcCv.Text = FormatValue(dblPressure)
        Else
            txtCalcCv.Text = "0"
        End If
    ElseIf cboSource.Text = "Steam" Or cboSource.Text = "Heat Exchanger (Steam to Water)" Then
        If Val(txtInletPressure.Text) > 0 And Val(txtOutletPressure.Text) > 0 And Val(txtFlowHR.Text) > 0 And Val(txtInletPressure.Text) > Val(txtOutletPressure.Text) Then
            Dim dblTemp As Double, dblPressure As Double
            ' This is the steam Cv denominator: 3 * Sqrt((P1 - P2) * (14.7 + P2)), with 14.7
            ' turning outlet gauge pressure into absolute. With the default inlet of 5 and outlet
            ' of 1, that is 3 * Sqrt(4 * 15.7), about 23.77, so 100 lb/hr gives a Cv of 4.21. The
            ' guard above requires each value to be greater than zero and the inlet to exceed the
            ' outlet.
            dblTemp = 3 * Math.Sqrt((Val(txtInletPressure.Text) - Val(txtOutletPressure.Text)) * (14.7 + Val(txtOutletPressure.Text)))
            dblPressure = Val(txtFlowHR.Text) / dblTemp
            ' Same hundredths rounding as the water branch.
            dblPressure = CLng((dblPressure + 0.005) * 100) / 100
            txtCalcCv.Text = FormatValue(dblPressure)
        Else
            txtCalcCv.Text = "0"
        End If
    Else
        ' A source outside the four known names leaves Cv at "0".
        txtCalcCv.Text = "0"
    End If
End Sub

''' <summary>
''' Turns the target amount in txtAdv1 and the temperature boxes into a flow, writing steam results
''' to txtFlowHR and water results to txtFlowGPM. Writing either box raises its TextChanged, so
''' CalculateCv runs on the raw number and again if formatting changes the text. Negative results
''' are replaced with 0, and missing or zero inputs write "0". Targets with no case here, such as
''' GPM for water or LBS/HR, leave the flows as typed.
''' </summary>
Private Sub CalculateBasicValues()
    Select Case cboTarget.Text
        Case "GPM"
            If cboSource.Text = "Heat Exchanger (Steam to Water)" Then
                If Val(txtAdv1.Text) > 0 And Val(txtWaterInlet.Text) > 0 And Val(txtWaterOutlet.Text) > 0 Then
                    ' Heat exchanger: steam lb/hr = GPM × (outlet − inlet) × 0.5. For example, 10
                    ' GPM going from 140 to 180 gives 10 × 40 × 0.5 = 200.
                    txtFlowHR.Text = Val(txtAdv1.Text) * (Val(txtWaterOutlet.Text) - Val(txtWaterInlet.Text)) * 0.5
                    ' The raw product was written as text by implicit conversion and is read back
                    ' with Val. A negative value, from an outlet below the inlet, is swapped for
                    ' Integer 0 by IIf before formatting.
                    txtFlowHR.Text = FormatValue(IIf(Val(txtFlowHR.Text) < 0, 0, txtFlowHR.Text))
                Else
                    txtFlowHR.Text = "0"
                End If
            End If
        Case "CFM"
            If cboSource.Text = "Steam" Then
                If Val(txtAdv1.Text) > 0 And Val(txtWaterInlet.Text) > 0 And Val(txtWaterOutlet.Text) > 0 Then
                    ' Steam CFM: lb/hr = CFM × (outlet − inlet) / 890, using the air temperatures
                    ' held in the relabeled water row. For example, 1000 CFM from 50 to 90 gives
                    ' 40000 / 890 ≈ 44.94.
                    txtFlowHR.Text = Val(txtAdv1.Text) * (Val(txtWaterOutlet.Text) - Val(txtWaterInlet.Text)) / 890
                    txtFlowHR.Text = FormatValue(IIf(Val(txtFlowHR.Text) < 0, 0, txtFlowHR.Text))
                Else
                    txtFlowHR.Text = "0"
                End If
            ElseIf cboSource.Text = "Hot Water" Then
                ' All five inputs must be above zero and each inlet/outlet pair must differ, which
                ' keeps the divisor (water inlet − outlet) × 500 from being zero.
                If Val(txtAdv1.Text) > 0 And Val(txtWaterInlet.Text) > 0 And Val(txtWaterOutlet.Text) > 0 And Val(txtAirInlet.Text) > 0 And Val(txtAirOutlet.Text) > 0 And Val(txtWaterInlet.Text) <> Val(txtWaterOutlet.Text) And Val(txtAirInlet.Text) <> Val(txtAirOutlet.Text) Then
                    ' Hot water CFM: GPM = CFM × 1.08 × (air outlet − inlet) / ((water inlet −
                    ' outlet) × 500). For example, 1000 CFM, air 55 to 95 and water 180 to 160
                    ' give 43200 / 10000 = 4.32.
                    txtFlowGPM.Text = Val(txtAdv1.Text) * 1.08 * (Val(txtAirOutlet.Text) - Val(txtAirInlet.Text)) / ((Val(txtWaterInlet.Text) - Val(txtWaterOutlet.Text)) * 500)
                    txtFlowGPM.Text = FormatValue(IIf(Val(txtFlowGPM.Text) < 0, 0, txtFlowGPM.Text))
                Else
                    txtFlowGPM.Text = "0"
                End If
            ElseIf cboSource.Text = "Chilled Water" Then
                If Val(txtAdv1.Text) > 0 And Val(txtWaterInlet.Text) > 0 And Val(txtWaterOutlet.Text) > 0 And Val(txtAirInlet.Text) > 0 And Val(txtAirOutlet.Text) > 0 And Val(txtWaterInlet.Text) <> Val(txtWaterOutlet.Text) And Val(txtAirInlet.Text) <> Val(txtAirOutlet.Text) Then
                    ' Chilled water CFM: GPM = (air inlet − outlet enthalpy) × CFM × 0.075 × 60 /
                    ' ((water outlet − inlet) × 500). For example, enthalpies 30 and 22, 1000 CFM
                    ' and water 45 to 55 give 8 × 1000 × 4.5 / 5000 = 7.2.
                    txtFlowGPM.Text = (Val(txtAirInlet.Text) - Val(txtAirOutlet.Text)) * Val(txtAdv1.Text) * 0.075 * 60 / ((Val(txtWaterOutlet.Text) - Val(txtWaterInlet.Text)) * 500)
                    txtFlowGPM.Text = FormatValue(IIf(Val(txtFlowGPM.Text) < 0, 0, txtFlowGPM.Text))
                Else
                    txtFlowGPM.Text = "0"
                End If
            End If
        Case "BTU"
            If cboSource.Text = "Steam" Then
                If Val(txtAdv1.Text) > 0 Then
                    ' Steam BTU: lb/hr = BTU/HR / 970, so 97000 gives 100.
                    txtFlowHR.Text = Val(txtAdv1.Text) / 970
                    txtFlowHR.Text = FormatValue(IIf(Val(txtFlowHR.Text) < 0, 0, txtFlowHR.Text))
                Else
                    txtFlowHR.Text = "0"
                End If
            ElseIf cboSource.Text = "Hot Water" Then
                If Val(txtAdv1.Text) > 0 And Val(txtWaterInlet.Text) > 0 And Val(txtWaterOutlet.Text) > 0 And Val(txtWaterInlet.Text) <> Val(txtWaterOutlet.Text) Then
                    ' Hot water BTU: GPM = BTU/HR / ((inlet − outlet) × 500); 100000 with water
                    ' 180 to 160 gives 10. The inequality test in the guard keeps the divisor
                    ' nonzero.
                    txtFlowGPM.Text = Val(txtAdv1.Text) / ((Val(txtWaterInlet.Text) - Val(txtWaterOutlet.Text)) * 500)
                    txtFlowGPM.Text = FormatValue(IIf(Val(txtFlowGPM.Text) < 0, 0, txtFlowGPM.Text))
                Else
                    txtFlowGPM.Text = "0"
                End If
            ElseIf cboSource.Text = "Chilled Water" Then
                If Val(txtAdv1.Text) > 0 And Val(txtWaterInlet.Text) > 0 And Val(txtWaterOutlet.Text) > 0 And Val(txtWaterInlet.Text) <> Val(txtWaterOutlet.Text) Then
                    ' Chilled water takes outlet minus inlet instead, so 100000 BTU/HR with water
                    ' 45 to 55 gives 100000 / 5000 = 20.
                    txtFlowGPM.Text = Val(txtAdv1.Text) / ((Val(txtWaterOutlet.Text) - Val(txtWaterInlet.Text)) * 500)
                    txtFlowGPM.Text = FormatValue(IIf(Val(txtFlowGPM.Text) < 0, 0, txtFlowGPM.Text))
                Else
                    txtFlowGPM.Text = "0"
                End If
            End If
        Case "MBH"
            If cboSource.Text = "Steam" Then
                If Val(txtAdv1.Text) > 0 Then
                    ' Steam MBH: lb/hr = MBH × 1.03093, so 100 gives 103.093.
                    txtFlowHR.Text = Val(txtAdv1.Text) * 1.03093
                    txtFlowHR.Text = FormatValue(IIf(Val(txtFlowHR.Text) < 0, 0, txtFlowHR.Text))
                Else
                    txtFlowHR.Text = "0"
                End If
            ElseIf cboSource.Text = "Hot Water" Then
                ' In this branch the outlet only has to be nonzero, while the other branches
                ' require it to be above zero; the inequality still keeps the divisor from being
                ' zero.
                If Val(txtAdv1.Text) > 0 And Val(txtWaterInlet.Text) > 0 And Val(txtWaterOutlet.Text) <> 0 And Val(txtWaterInlet.Text) <> Val(txtWaterOutlet.Text) Then
                    ' Hot water MBH: GPM = MBH / ((inlet − outlet) × 0.5); 100 MBH over 180 to 160
                    ' gives 10, the same as the BTU branch gives for 100000 BTU/HR.
                    txtFlowGPM.Text = Val(txtAdv1.Text) / ((Val(txtWaterInlet.Text) - Val(txtWaterOutlet.Text)) * 0.5)
                    txtFlowGPM.Text = FormatValue(IIf(Val(txtFlowGPM.Text) < 0, 0, txtFlowGPM.Text))
                Else
                    txtFlowGPM.Text = "0"
                End If
            ElseIf cboSource.Text = "Chilled Water" Then
                If Val(txtAdv1.Text) > 0 And Val(txtWaterInlet.Text) > 0 And Val(txtWaterOutlet.Text) > 0 And Val(txtWaterInlet.Text) <> Val(txtWaterOutlet.Text) Then
                    ' Chilled water MBH takes outlet minus inlet, so 100 MBH over 45 to 55 gives
                    ' 100 / 5 = 20.
                    txtFlowGPM.Text = Val(txtAdv1.Text) / ((Val(txtWaterOutlet.Text) - Val(txtWaterInlet.Text)) * 0.5)
                    txtFlowGPM.Text = FormatValue(IIf(Val(txtFlowGPM.Text) < 0, 0, txtFlowGPM.Text))
                Else
                    txtFlowGPM.Text = "0"
                End If
            End If
    End Select
    ' Called only to recolor labels for the new values; its result is ignored, and CalculateCv may
    ' already have run through the flow box's TextChanged.
    CheckForErrors()
End Sub

''' <summary>
''' Returns True when any checked box is negative or not numeric, painting that box's label red and
''' the others black. The implicit return value starts False and is only ever set to True. Every
''' test runs with no early exit, so all labels are refreshed on each call. IsNumeric rejects an
''' empty box, so clearing any field flags it.
''' </summary>
Public Function CheckForErrors() As Boolean
    If Val(txtFlowGPM.Text) < 0 Or Not IsNumeric(txtFlowGPM.Text) Then
        lblFlowGPM.ForeColor = Color.Red
        CheckForErrors = True
    Else
        lblFlowGPM.ForeColor = Color.Black
    End If
    If Val(txtFlowHR.Text) < 0 Or Not IsNumeric(txtFlowHR.Text) Then
        lblFlowHr.ForeColor = Color.Red
        CheckForErrors = True
    Else
        lblFlowHr.ForeColor = Color.Black
    End If
    If Val(txtPressureDrop.Text) < 0 Or Not IsNumeric(txtPressureDrop.Text) Then
        lblPressureDrop.ForeColor = Color.Red
        CheckForErrors = True
    Else
        lblPressureDrop.ForeColor = Color.Black
    End If
    If Val(txtInletPressure.Text) < 0 Or Not IsNumeric(txtInletPressure.Text) Then
        lblInletPressure.ForeColor = Color.Red
        CheckForErrors = True
    Else
        lblInletPressure.ForeColor = Color.Black
    End If
    If Val(txtOutletPressure.Text) < 0 Or Not IsNumeric(txtOutletPressure.Text) Then
        lblOutletPressure.ForeColor = Color.Red
        CheckForErrors = True
    Else
        lblOutletPressure.ForeColor = Color.Black
    End If
    ' These two minimum-pressure boxes are checked here only, yet a bad value in either still
    ' makes CalculateCv exit.
    If Val(txtMinimumPressure.Text) < 0 Or Not IsNumeric(txtMinimumPressure.Text) Then
        lblStemUp.ForeColor = Color.Red
        CheckForErrors = True
    Else
        lblStemUp.ForeColor = Color.Black
    End If
    If Val(txtMinimumPressureDn.Text) < 0 Or Not IsNumeric(txtMinimumPressureDn.Text) Then
        lblStemDn.ForeColor = Color.Red
        CheckForErrors = True
    Else
        lblStemDn.ForeColor = Color.Black
    End If
    If Val(txtAdv1.Text) < 0 Or Not IsNumeric(txtAdv1.Text) Then
        lblAdv1.ForeColor = Color.Red
        CheckForErrors = True
    Else
        lblAdv1.ForeColor = Color.Black
    End If
    ' The temperature rule depends on the source. Steam sources flag an inlet above the outlet,
    ' hot water flags a water rise or an air drop, and chilled water flags a water drop or an air
    ' rise; equal values pass. The imperial boxes are tested whether or not they are shown, and
    ' the source and target handlers reset them to 0, which passes.
    Select Case cboSource.Text
        Case "Heat Exchanger (Steam to Water)"
            If Val(txtWaterInlet.Text) > Val(txtWaterOutlet.Text) Or Not IsNumeric(txtWaterInlet.Text) Or Not IsNumeric(txtWaterOutlet.Text) Then
                lblInlet.ForeColor = Color.Red
                lblOutlet.ForeColor = Color.Red
                CheckForErrors = True
            Else
                lblInlet.ForeColor = Color.Black
                lblOutlet.ForeColor = Color.Black
            End If
        Case "Steam"
            If Val(txtWaterInlet.Text) > Val(txtWaterOutlet.Text) Or Not IsNumeric(txtWaterInlet.Text) Or Not IsNumeric(txtWaterOutlet.Text) Then
                lblInlet.ForeColor = Color.Red
                lblOutlet.ForeColor = Color.Red
                CheckForErrors = True
            Else
                lblInlet.ForeColor = Color.Black
                lblOutlet.ForeColor = Color.Black
            End If
        Case "Hot Water"
            If Val(txtWaterInlet.Text) < Val(txtWaterOutlet.Text) Or Val(txtAirInlet.Text) > Val(txtAirOutlet.Text) Or Not IsNumeric(txtWaterInlet.Text) Or Not IsNumeric(txtWaterOutlet.Text) Or Not IsNumeric(txtAirInlet.Text) Or Not IsNumeric(txtAirOutlet.Text) Then
                lblInlet.ForeColor = Color.Red
                lblOutlet.ForeColor = Color.Red
                CheckForErrors = True
            Else
                lblInlet.ForeColor = Color.Black
                lblOutlet.ForeColor = Color.Black
            End If
        Case "Chilled Water"
            If Val(txtWaterInlet.Text) > Val(txtWaterOutlet.Text) Or Val(txtAirInlet.Text) < Val(txtAirOutlet.Text) Or Not IsNumeric(txtWaterInlet.Text) Or Not IsNumeric(txtWaterOutlet.Text) Or Not IsNumeric(txtAirInlet.Text) Or Not IsNumeric(txtAirOutlet.Text) Then
                lblInlet.ForeColor = Color.Red
                lblOutlet.ForeColor = Color.Red
                CheckForErrors = True
            Else
                lblInlet.ForeColor = Color.Black
                lblOutlet.ForeColor = Color.Black
            End If
    End Select
End Function

''' <summary>
''' Resets the form for a new source: updates visibility, zeroes the flow and advanced inputs, then
''' rebuilds the target list. Each zeroing raises that box's TextChanged, so CalculateCv and
''' CalculateBasicValues run before the new targets exist. Items.Clear removes the selection and
''' adding items selects nothing; Initialize sets index 0 after the first build.
''' </summary>
Private Sub cboSource_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSource.SelectedIndexChanged
    cboTarget.Items.Clear()
    fcboTarget = False
    ShowHideBasicControls()
    ShowHideAdvancedControls()
    txtFlowGPM.Text = "0"
    txtFlowHR.Text = "0"
    txtAdv1.Text = "0"
    txtWaterInlet.Text = "0"
    txtWaterOutlet.Text = "0"
    txtAirInlet.Text = "0"
    txtAirOutlet.Text = "0"
    cboTarget.Items.Clear()
    Select Case cboSource.Text
        ' A heat exchanger offers only GPM; any other source text leaves the target list empty.
        Case "Hot Water", "Chilled Water"
            cboTarget.Items.Add("GPM")
            cboTarget.Items.Add("BTU")
            cboTarget.Items.Add("CFM")
            cboTarget.Items.Add("MBH")
        Case "Steam"
            cboTarget.Items.Add("LBS/HR")
            cboTarget.Items.Add("BTU")
            cboTarget.Items.Add("CFM")
            cboTarget.Items.Add("MBH")
        Case "Heat Exchanger (Steam to Water)"
            cboTarget.Items.Add("GPM")
    End Select
End Sub

''' <summary>
''' Redraws and zeroes the advanced inputs, then calls CalculateBasicValues directly, because boxes
''' that already hold "0" raise no TextChanged and would otherwise skip the recalculation.
''' </summary>
Private Sub cboTarget_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTarget.SelectedIndexChanged
    ShowHideAdvancedControls()

    txtAdv1.Text = "0"
    txtWaterInlet.Text = "0"
    txtWaterOutlet.Text = "0"
    txtAirInlet.Text = "0"
    txtAirOutlet.Text = "0"
    CalculateBasicValues()
End Sub

''' <summary>
''' Validated runs when focus leaves the box, so flows written by CalculateBasicValues are not
''' mirrored here. 10 GPM becomes 0.6309 L/s.
''' </summary>
Private Sub txtFlowGPM_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFlowGPM.Validated
    txtFlowLs.Text = FormatValue(Val(txtFlowGPM.Text) * 0.06309)
End Sub

''' <summary>
''' Every keystroke recomputes Cv, including for steam sources, whose formula ignores this box.
''' </summary>
Private Sub txtFlowGPM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFlowGPM.TextChanged
    CalculateCv()
End Sub

''' <summary>
''' Leaving this box with any text zeroes the lb/hr box, so only one flow stays nonzero. If that
''' changes the lb/hr text, its TextChanged runs CalculateCv again.
''' </summary>
Private Sub txtFlowGPM_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFlowGPM.LostFocus
    If txtFlowGPM.TextLength > 0 Then txtFlowHR.Text = "0"
End Sub

''' <summary>
''' lb/hr to kg/s by 0.000126. 100 lb/hr is 0.0126, which the three-decimal format shows as 0.013.
''' </summary>
Private Sub txtFlowHR_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFlowHR.Validated
    txtFlowKGs.Text = FormatValue(Val(txtFlowHR.Text) * 0.000126)
End Sub

Private Sub txtFlowHR_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFlowHR.TextChanged
    CalculateCv()
End Sub

''' <summary>
''' The mirror of the GPM rule: leaving a non-empty lb/hr box zeroes the GPM box.
''' </summary>
Private Sub txtFlowHR_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFlowHR.LostFocus
    If txtFlowHR.TextLength > 0 Then txtFlowGPM.Text = "0"
End Sub

''' <summary>
''' Writes the imperial box, whose TextChanged recomputes Cv. A displayed 0.013 kg/s comes back as
''' about 103.175 lb/hr rather than 100.
''' </summary>
Private Sub txtFlowKGs_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFlowKGs.Validated
    txtFlowHR.Text = FormatValue(Val(txtFlowKGs.Text) / 0.000126)
End Sub

''' <summary>
''' GPM = L/s / 0.06309, so 0.631 gives about 10.0016; the write raises txtFlowGPM_TextChanged and a
''' new Cv.
''' </summary>
Private Sub txtFlowLs_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFlowLs.Validated
    txtFlowGPM.Text = FormatValue(Val(txtFlowLs.Text) / 0.06309)
End Sub

''' <summary>
''' CalculateCv runs CheckForErrors again itself, so the call before it only refreshes the label
''' colors.
''' </summary>
Private Sub txtPressureDrop_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPressureDrop.TextChanged
    CheckForErrors()
    CalculateCv()
End Sub

''' <summary>
''' Any inlet change overwrites the outlet with 20% of the inlet up to 15, and 42% above that, so 5
''' gives 1.0 and 50 gives 21.0. The outlet's own TextChanged usually runs CheckForErrors and
''' CalculateCv first, and the two calls below repeat them.
''' </summary>
Private Sub txtInletPressure_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInletPressure.TextChanged
    If Val(txtInletPressure.Text) <= 15 Then
        txtOutletPressure.Text = FormatValue(Val(txtInletPressure.Text) * 0.2)
    Else
        txtOutletPressure.Text = FormatValue(Val(txtInletPressure.Text) * 0.42)
    End If
    CheckForErrors()
    CalculateCv()
End Sub

Private Sub txtInletPressure_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInletPressure.Validated
    ' psi to kPa by 6.8948, so 5 becomes 34.474. The metric outlet box changes only through
    ' txtOutletPressure's Validated handler, not through the automatic outlet rule.
    txtInletPressureM.Text = FormatValue(Val(txtInletPressure.Text) * 6.8948)
End Sub

Private Sub txtInletPressureM_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtInletPressureM.Validated
    ' Writing the imperial inlet reruns the automatic outlet rule and the Cv calculation.
    txtInletPressure.Text = FormatValue(Val(txtInletPressureM.Text) / 6.8948)
End Sub

Private Sub txtOutletPressure_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOutletPressure.TextChanged
    CheckForErrors()
    CalculateCv()
End Sub

Private Sub txtOutletPressure_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOutletPressure.Validated
    txtOutletPressureM.Text = FormatValue(Val(txtOutletPressure.Text) * 6.8948)
End Sub

Private Sub txtOutletPressureM_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOutletPressureM.Validated
    txtOutletPressure.Text = FormatValue(Val(txtOutletPressureM.Text) / 6.8948)
End Sub

Private Sub txtAdv1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAdv1.TextChanged
    ' Each keystroke in the target amount reruns CalculateBasicValues and, through the flow box it
    ' writes, CalculateCv.
    CalculateBasicValues()
End Sub

Private Sub txtAdv1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAdv1.Validated
    ' The factor follows the target caption set by ShowHideAdvancedControls: GPM to L/s by
    ' 0.06309, BTU/HR to kW by 0.000293083 (100000 gives 29.308), CFM to L/s by 0.4719 (1000 gives
    ' 471.9), and MBH divided by 3.4121 (100 gives 29.307). The LBS/HR target shares the GPM
    ' factor.
    Select Case cboTarget.Text
        Case "GPM", "LBS/HR"
            txtAdv1M.Text = FormatValue(Val(txtAdv1.Text) * 0.06309)
        Case "BTU"
            txtAdv1M.Text = FormatValue(Val(txtAdv1.Text) * 0.000293083)
        Case "CFM"
            txtAdv1M.Text = FormatValue(Val(txtAdv1.Text) * 0.4719)
        Case "MBH"
            txtAdv1M.Text = FormatValue(Val(txtAdv1.Text) / 3.4121)
    End Select
End Sub

Private Sub txtAdv1M_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAdv1M.Validated
    ' The inverse of txtAdv1_Validated. Writing txtAdv1 raises its TextChanged, so the derived
    ' flow and Cv are recomputed.
    Select Case cboTarget.Text
        Case "GPM", "LBS/HR"
            txtAdv1.Text = FormatValue(Val(txtAdv1M.Text) / 0.06309)
        Case "BTU"
            txtAdv1.Text = FormatValue(Val(txtAdv1M.Text) / 0.000293083)
        Case "CFM"
            txtAdv1.Text = FormatValue(Val(txtAdv1M.Text) / 0.4719)
        Case "MBH"
            txtAdv1.Text = FormatValue(Val(txtAdv1M.Text) * 3.4121)
    End Select
End Sub

Private Sub txtAirInlet_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAirInlet.Validated
    ' Temperatures are scaled by 0.5555 alone, so 180 becomes 99.99. The air and water rows all
    ' use this same factor.
    txtAirInletM.Text = FormatValue(Val(txtAirInlet.Text) * 0.5555)
End Sub

Private Sub txtAirInlet_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAirInlet.TextChanged
    ' Each change to an air value reruns CalculateBasicValues. Under chilled water with a CFM
    ' target, this value is an enthalpy.
    CalculateBasicValues()
End Sub

Private Sub txtAirInletM_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAirInletM.Validated
    ' Dividing by the same factor restores the imperial value, so 99.99 returns to 180.
    txtAirInlet.Text = FormatValue(Val(txtAirInletM.Text) / 0.5555)
End Sub

Private Sub txtAirOutlet_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAirOutlet.Validated
    txtAirOutletM.Text = FormatValue(Val(txtAirOutlet.Text) * 0.5555)
End Sub

Private Sub txtAirOutlet_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAirOutlet.TextChanged
    ' The air outlet feeds the same CFM formulas as the air inlet, so each keystroke here can
    ' rewrite txtFlowGPM.
    CalculateBasicValues()
End Sub

Private Sub txtAirOutletM_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAirOutletM.Validated
    ' The metric air outlet writes the imperial box, which then runs CalculateBasicValues.
    txtAirOutlet.Text = FormatValue(Val(txtAirOutletM.Text) / 0.5555)
End Sub

Private Sub txtWaterInlet_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWaterInlet.Validated
    ' For steam with a CFM target this row holds air temperatures, which are converted the same
    ' way.
    txtWaterInletM.Text = FormatValue(Val(txtWaterInlet.Text) * 0.5555)
End Sub

Private Sub txtWaterInlet_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWaterInlet.TextChanged
    ' The water inlet takes part in every temperature difference in CalculateBasicValues, so each
    ' keystroke can rewrite txtFlowGPM or txtFlowHR.
    CalculateBasicValues()
End Sub

Private Sub txtWaterInletM_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWaterInletM.Validated
    ' The metric water inlet writes the imperial box, so CalculateBasicValues and then CalculateCv
    ' follow.
    txtWaterInlet.Text = FormatValue(Val(txtWaterInletM.Text) / 0.5555)
End Sub

Private Sub txtWaterOutlet_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWaterOutlet.Validated
    ' The same 0.5555 scaling as the other temperature boxes, so 55 becomes 30.5525.
    txtWaterOutletM.Text = FormatValue(Val(txtWaterOutlet.Text) * 0.5555)
End Sub

Private Sub txtWaterOutlet_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWaterOutlet.TextChanged
    ' The water outlet pairs with the inlet in each difference, so it also reruns
    ' CalculateBasicValues on every change.
    CalculateBasicValues()
End Sub

Private Sub txtWaterOutletM_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWaterOutletM.Validated
    ' The metric water outlet writes the imperial box, so its TextChanged starts the same
    ' recalculation chain.
    txtWaterOutlet.Text = FormatValue(Val(txtWaterOutletM.Text) / 0.5555)
End Sub

End Class
