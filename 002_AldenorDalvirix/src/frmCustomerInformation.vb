' A dialog that moves customer information and the air and water discount multipliers between the
' shared DalvirixGlobals.Current state and its controls. Load fills each TextBox from
' CustomerInformationField, keyed by the box's name without its first three characters, and sets
' both discount spinners. OK writes the boxes and spinners back and hides the form. Cancel reruns
' Load to restore the stored values, then hides.
Imports Aldenor.Windows.Forms
Imports Aldenor.IO

Public Class frmCustomerInformation

    '----------------------------------------------------------------------------------------------
    '----- Name   : frmCustomerData_Load
    '----- Purpose: Accepts Customer Form Data For The Product Selection
    '----------------------------------------------------------------------------------------------
    Private Sub frmCustomerData_Load(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles Me.Load
        Dim objIniFile As SwIniFile = DalvirixGlobals.Current.IniFile

        'Translate
        DalvirixTextTranslations.LoadTextTranslationsForControl( _
                            Me, _
                            "")

        For Each ctlControl As Control In SwForm.GetAllControls(Me)

            Dim cctlControltype As Type = ctlControl.GetType()

            ' The exact type comparison skips controls of types derived from TextBox.
            If cctlControltype Is GetType(TextBox) Then

                Dim txtTextBox As TextBox = ctlControl
                ' Mid is 1-based, so starting at 4 drops a three-letter prefix: "txtCity" gives
                ' the key "City".
                Dim strKeyword As String = Mid(txtTextBox.Name, 4)

                txtTextBox.Text = _
                    DalvirixGlobals.Current.CustomerInformationField(strKeyword)

            End If

        Next ctlControl

        ' In the AM region the air spinner and both discount labels are hidden, but both spinners
        ' are still set below and saved on OK.
        If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
            nudDiscountAir.Visible = False
            lblDiscountAir.Visible = False
            lblDiscountWater.Visible = False
        End If

        SwNumericUpDown.SetValue( _
            Me.nudDiscountAir, _
            DalvirixGlobals.Current.AirDiscountMultiplier)

        SwNumericUpDown.SetValue( _
            Me.nudDiscountWater, _
            DalvirixGlobals.Current.WaterDiscountMultiplier)
    End Sub

    Private Sub btnCancel_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Hide keeps this instance alive and Load fires only on first show, so the stored
        ' values are put back into the fields here before hiding.
        frmCustomerData_Load(Nothing, Nothing)
        Hide()
    End Sub

    Private Sub btnOK_Click( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles btnOK.Click
        Dim objIniFile As SwIniFile = DalvirixGlobals.Current.IniFile

        For Each ctlControl As Control In SwForm.GetAllControls(Me)

            ' This uses the same exact-type filter and key rule as Load, so every field that is
            ' read in is also written back.
            If (ctlControl.GetType IsNot GetType(TextBox)) Then
                Continue For
            End If

            Dim txtTextBox As TextBox = ctlControl
            Dim strKeyword As String = Mid(txtTextBox.Name, 4)

            DalvirixGlobals.Current.CustomerInformationField(strKeyword) = txtTextBox.Text

        Next ctlControl

        ' The spinner holds a Decimal, which is converted to the Double the multiplier stores.
        DalvirixGlobals.Current.AirDiscountMultiplier = _
            Convert.ToDouble(Me.nudDiscountAir.Value)
        DalvirixGlobals.Current.WaterDiscountMultiplier = _
            Convert.ToDouble(Me.nudDiscountWater.Value)

        ' Hiding keeps this instance and its values for the next time the form is shown.
        Me.Hide()
    End Sub
End Class
