Public Class frmSelectUnits

  Private Sub frmSelectUnits_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
    DalvirixTextTranslations.LoadTextTranslationsForControl(Me, "")

    ' Any flow unit other than l/s, including GPM from the Americas default, checks m3/h, so
    ' pressing OK stores m3/h.
    optLitersPerSecond.Checked = (DalvirixGlobals.Current.FlowUnits = DalvirixFlowUnit.ls)  ' assume m3/h if not set to l/s
    optMetersCubed.Checked = Not optLitersPerSecond.Checked

    ' Likewise psi shows as kPa and is replaced by kPa on OK.
    optBar.Checked = (DalvirixGlobals.Current.PressureUnits = DalvirixPressureUnit.bar) ' assume kPa if not set to bar
    optKpa.Checked = Not optBar.Checked
  End Sub

  Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
    Dim eFlowUnits As DalvirixFlowUnit = DalvirixFlowUnit.m3h ' assume m3/h if not l/s
    If optLitersPerSecond.Checked Then eFlowUnits = DalvirixFlowUnit.ls
    Dim ePressureUnits As DalvirixPressureUnit = DalvirixPressureUnit.kPa ' assume kPa if not bar
    If optBar.Checked Then ePressureUnits = DalvirixPressureUnit.bar

    DalvirixGlobals.Current.FlowUnits = eFlowUnits
    DalvirixGlobals.Current.PressureUnits = ePressureUnits

    DialogResult = DialogResult.OK
    Me.Close()
  End Sub

  Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
    DialogResult = DialogResult.Cancel
    Me.Close()
  End Sub
End Class
