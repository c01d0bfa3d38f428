Partial Class frmDsPartFindValve
    Inherits Aldenor.Applications.DesignerSuite.frmDsPartFind

    Friend WithEvents lblFailSafePosition As System.Windows.Forms.Label
    Friend WithEvents cbxFailSafePosition As System.Windows.Forms.ComboBox
    Friend WithEvents txtCv As System.Windows.Forms.TextBox
    Friend WithEvents txtCvMin As System.Windows.Forms.TextBox
    Friend WithEvents txtCvMax As System.Windows.Forms.TextBox
    Friend WithEvents nudCvMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudCvMax As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents grpCv As System.Windows.Forms.GroupBox
    Friend WithEvents chkCvRange As System.Windows.Forms.CheckBox
    Friend WithEvents btnCvCalc As System.Windows.Forms.Button
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents optActuators As System.Windows.Forms.RadioButton
    Friend WithEvents pbxImage2 As System.Windows.Forms.PictureBox
    Friend WithEvents pbxImage1 As System.Windows.Forms.PictureBox
    Friend WithEvents chkSystemPressure As System.Windows.Forms.CheckBox
    Friend WithEvents nudSystemPressure As System.Windows.Forms.NumericUpDown
    Public WithEvents nudSteamInletPressure As System.Windows.Forms.NumericUpDown
    Public WithEvents nudLbsHr As System.Windows.Forms.NumericUpDown
    Public WithEvents nudFlowGpm As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents grpActualPressureDrop As System.Windows.Forms.GroupBox
    Public WithEvents optLbsHr As System.Windows.Forms.RadioButton
    Public WithEvents optFlowGpm As System.Windows.Forms.RadioButton
    Friend WithEvents lblImages As System.Windows.Forms.Label
    Protected WithEvents chkNewConstructionParts As System.Windows.Forms.CheckBox
    Friend WithEvents chkAssemblyHasPositioner As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbxActuatorSignalRange As System.Windows.Forms.ComboBox
    Friend WithEvents lblAssemblySignalRange As System.Windows.Forms.Label
    Friend WithEvents cbxAssemblySignalRange As System.Windows.Forms.ComboBox
    Public WithEvents btnOptions As System.Windows.Forms.Button
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
