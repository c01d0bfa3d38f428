' Computes a flow value from user inputs and offers it back to the caller through a dialog result.
' The imperial panel has two methods: air volume with air and water temperature differences, or
' heat load with one temperature difference. The metric panel uses power with a temperature
' difference. Initialize must run first: it attaches validation wrappers, puts the chosen region's
' panel inside grpFlow, hides the other panel and disables transfer. Each input's TextChanged
' recalculates a rounded result, shows it in a display box and stores it in Flow, whose setter
' enables transfer only above zero.
Imports Aldenor.Windows.Forms
Imports Aldenor.Types.SwDouble
Public Class frmCalculations
    Private mvarFlow As Double

    Public Property Flow() As Double
        Get
            Return mvarFlow
        End Get
        Set(ByVal value As Double)
            mvarFlow = value
            ' Every calculation path stores its result through this property, so the transfer
            ' button state is re-evaluated on each change.
            FlowValueChanged()
        End Set
    End Property


    Public ReadOnly Property Power() As Double
        Get
            ' Reads the textbox each time it is called, so the value reflects the box at that
            ' moment rather than the last calculation.
            Return Parse(txtPower.Text, 0)
        End Get
    End Property
    Public ReadOnly Property DeltaTEu() As Double
        Get
            Return Parse(txtDeltaTEu.Text, 0)
        End Get
    End Property


    Public Sub Initialize(ByVal intRegion As DalvirixRegion)
        Call DalvirixTextTranslations.LoadTextTranslationsForControl(Me, "")
        Dim myPanel As Panel
        Dim myOtherPanel As Panel
        lblCalcPower.Text &= " [kW]"
        lblCalcDeltaT.Text &= " [°K]"
        Dim TW As SwTextboxWrapper
        TW = New SwTextboxWrapper(txtCfm, SwTextboxWrapper.SwTextboxValidationType.ValidatePositiveInteger, -1)
        TW = New SwTextboxWrapper(txtDeltaTAir, SwTextboxWrapper.SwTextboxValidationType.ValidatePositiveInteger, -1)
        TW = New SwTextboxWrapper(txtDeltaTWater, SwTextboxWrapper.SwTextboxValidationType.ValidatePositiveInteger, -1)
        TW = New SwTextboxWrapper(txtBtuh, SwTextboxWrapper.SwTextboxValidationType.ValidatePositiveInteger, -1)
        TW = New SwTextboxWrapper(txtDeltaTAm, SwTextboxWrapper.SwTextboxValidationType.ValidatePositiveInteger, -1)
        TW = New SwTextboxWrapper(txtPower, SwTextboxWrapper.SwTextboxValidationType.ValidatePositiveInteger, -1)
        TW = New SwTextboxWrapper(txtDeltaTEu, SwTextboxWrapper.SwTextboxValidationType.ValidatePositiveInteger, -1)
        ' Any region other than AM gets the metric panel.
        If intRegion = DalvirixRegion.AM Then
            myPanel = pnlAm
            myOtherPanel = pnlEu
        Else
            myPanel = pnlEu
            myOtherPanel = pnlAm
        End If
        'Set up groupbox so it is proper size for panel, set panel to be inside groupbox
        grpFlow.Width = myPanel.Width + 10
        grpFlow.Height = myPanel.Height + 20
        ' The panel is removed from the form before being added, so it has a single parent; it
        ' then sits at (5,15), inside the margins added to grpFlow.
        Call Me.Controls.Remove(myPanel)
        Call grpFlow.Controls.Add(myPanel)
        myPanel.Location = New System.Drawing.Point(5, 15)
        myOtherPanel.Visible = False
        ' Worked sizes: a 300x200 panel gives grpFlow 310x220 and the form 350x310.
        Me.Width = grpFlow.Width + 40
        Me.Height = grpFlow.Height + 90
        ' Transfer stays off until some calculation yields a positive Flow.
        btnTransferCalc.Enabled = False
    End Sub
    Private Sub FlowValueChanged()
        'enable button only if we know what flow is
        btnTransferCalc.Enabled = (Flow > 0)
    End Sub

#Region "Am flow calculations"

    Private Sub optMethodA_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMethodA.CheckedChanged
        Call EnableAmMethods()
    End Sub

    Private Sub optMethodB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMethodB.CheckedChanged
        Call EnableAmMethods()
    End Sub

    Private Sub EnableAmMethods()
        pnlAmMethodB.Enabled = optMethodB.Checked
        pnlAmMethodA.Enabled = optMethodA.Checked
        If optMethodA.Checked Then
            ' Flow is passed ByRef to TryParse, so VB writes it back through the setter, updating
            ' the button; unparsable text sets Flow to 0. Switching methods therefore restores
            ' that method's last displayed result.
            Double.TryParse(txtGpmA.Text, Flow)
        Else
            Double.TryParse(txtGpmB.Text, Flow)
        End If
    End Sub

    Private Sub btnTransfer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTransferCalc.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Visible = False
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Visible = False
    End Sub

    Private Sub txtCfm_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCfm.TextChanged
        Call CalculateAmGpmA()
    End Sub

    Private Sub txtDeltaTAir_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDeltaTAir.TextChanged
        Call CalculateAmGpmA()
    End Sub

    Private Sub txtDeltaTWater_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDeltaTWater.TextChanged
        Call CalculateAmGpmA()
    End Sub

    Private Sub CalculateAmGpmA()
        Dim intCFM As Double
        Dim intAirDelta As Double
        Dim intWaterDelta As Double
        Dim dblGpm As Double
        Double.TryParse(txtCfm.Text, intCFM)
        Double.TryParse(txtDeltaTAir.Text, intAirDelta)
        Double.TryParse(txtDeltaTWater.Text, intWaterDelta)
        dblGpm = 0
        ' A zero or unparsable water difference leaves the result at 0 rather than dividing by
        ' zero.
        If intWaterDelta <> 0 Then
            'gpm = cfm * 1.08 * delta_t_air / (delta_t_water * 500)
            dblGpm = ((intCFM * 1.08 * intAirDelta) / (intWaterDelta * 500))
            ' Example: 1000 cfm, air 20, water 10 gives 21600 / 5000 = 4.32.
            dblGpm = Math.Round(dblGpm, 2)
        End If
        Flow = dblGpm
        txtGpmA.Text = dblGpm.ToString("0.00")
    End Sub


    Private Sub txtBtuh_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBtuh.TextChanged
        Call CalculateAmGpmB()
    End Sub

    Private Sub txtDeltaT_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDeltaTAm.TextChanged
        Call CalculateAmGpmB()
    End Sub

    Private Sub CalculateAmGpmB()
        Dim intBtuh As Double
        Dim intDeltaT As Double
        Dim dblGpm As Double
        Double.TryParse(txtBtuh.Text, intBtuh)
        Double.TryParse(txtDeltaTAm.Text, intDeltaT)
        dblGpm = 0
        ' A zero or unparsable temperature difference skips the division and yields 0.
        If intDeltaT <> 0 Then
            'gpm = Btuh/delta_t/60min/8.34#/Gal
            dblGpm = (intBtuh / (intDeltaT * 60 * 8.34))
            ' Example: 60000 Btuh with difference 20 gives 60000 / 10008 ≈ 5.995, rounded to 6.00.
            dblGpm = Math.Round(dblGpm, 2)
        End If
        Flow = dblGpm
        txtGpmB.Text = dblGpm.ToString("0.00")
    End Sub

#End Region

    Private Sub txtPower_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPower.TextChanged
        Call CalculateEuV100()
    End Sub


    Private Sub txtDeltaTEu_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDeltaTEu.TextChanged
        Call CalculateEuV100()
    End Sub

    Private Sub CalculateEuV100()
        Dim intDeltaT As Double
        Dim intKw As Double
        Dim dblV100 As Double
        Double.TryParse(txtPower.Text, intKw)
        Double.TryParse(txtDeltaTEu.Text, intDeltaT)
        dblV100 = 0
        ' As in the imperial methods, a zero difference keeps the result at 0.
        If intDeltaT <> 0 Then
            dblV100 = intKw / (intDeltaT * 1.163)
            ' Example: 10 kW with difference 20 gives 10 / 23.26 ≈ 0.43.
            dblV100 = Math.Round(dblV100, 2)
        End If
        Flow = dblV100
        ' The display always shows two decimals, including "0.00" when nothing could be computed.
        txtV100.Text = dblV100.ToString("0.00")
    End Sub

End Class
