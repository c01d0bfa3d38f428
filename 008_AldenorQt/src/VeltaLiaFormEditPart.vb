' A dialog that collects a part's number, quantity, BOM tag, description, flags, prices and labor
' factors, and on OK turns them into a new VeltaLiaPartNode exposed through QtPart. Initialize
' must be called before the form is shown so that the labor grid has its codes and factors. The
' grid is reformatted when the form loads and whenever the tab changes. Each of the three price
' boxes rejects text that will not parse. Once a box passes validation, RecalcPartPrices reformats
' all three inputs and refreshes the net cost and sell price.
Imports Aldenor.Qt.Node.Parts

Partial Public Class VeltaLiaFormEditPart

    Public Enum EditMode
        Unknown
        NewPart
        EditPart
        ViewPart
    End Enum

#Region " Function Results "

    Private mvarFormEditMode As EditMode
    Public Property FormEditMode() As EditMode
        Get
            Return Me.mvarFormEditMode
        End Get
        Set(ByVal value As EditMode)
            Me.mvarFormEditMode = value
        End Set
    End Property

    Private mvarQtPart As Node.Parts.VeltaLiaPartNode
    Public Property QtPart() As Node.Parts.VeltaLiaPartNode
        Get
            Return Me.mvarQtPart
        End Get
        Set(ByVal value As Node.Parts.VeltaLiaPartNode)
            Me.mvarQtPart = value
        End Set
    End Property

#End Region 'Function Results

#Region " Initialize "

    ''' <summary>
    ''' Initializes the custom part dialog box
    ''' </summary>
    ''' <param name="laborCodes">The labor code list.</param>
    ''' <param name="intEditMode">The Edit Mode.</param>
    Public Sub Initialize(ByVal laborCodes As VeltaLiaLaborCodeList, ByVal intEditMode As EditMode)

        Me.FormEditMode = intEditMode

        'Initialize Labor Code Factor List
        Dim laborFactors As New VeltaLiaLaborCodeFactorList
        ' The factor list is built from the same code list that is handed to the grid, so both
        ' describe one set of labor codes.
        laborFactors.InitializeFromLaborCodes(laborCodes)
        Me.uctLaborDataGridView.Initialize(laborCodes, laborFactors, True)

    End Sub

#End Region 'Initialize

#Region " Custom Section Button Events "

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click

        ' A new node is built on every OK click. Price text that is empty or will not parse is
        ' stored as 0 through the Parse fallback.
        Dim newPart As New Node.Parts.VeltaLiaPartNode
        newPart.PartNumber.Value = Me.txtPartNumber.Text
        ' The NumericUpDown value is a Decimal, so it is converted to the Double the node field
        ' holds.
        newPart.Quantity.Value = CDbl(Me.nudQuantity.Value)
        newPart.BomTag.Value = Me.txtBomTag.Text
        newPart.Description.Value = Me.txtDescription.Text
        newPart.ShowOnBom.Value = Me.chkShowOnBom.Checked
        newPart.IsNotTypical.Value = Me.chkIsNotTypical.Checked
        newPart.ListPrice.Value = Global.Aldenor.Types.SwDouble.Parse(Me.txtListPrice.Text, 0)
        newPart.CostMultiplier.Value = Global.Aldenor.Types.SwDouble.Parse(Me.txtCostMultiplier.Text, 0)
        newPart.SellPriceMultiplier.Value = Global.Aldenor.Types.SwDouble.Parse(Me.txtSellPriceMultiplier.Text, 0)
        newPart.LaborFactors = Me.uctLaborDataGridView.GetLaborFactorList()

        ' DialogResult is set before Close so that ShowDialog returns OK. The caller then reads
        ' QtPart. Cancel leaves QtPart as it was.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.QtPart = newPart
        Me.Close()

    End Sub

#End Region 'Custom Section Button Events

#Region " Form Events "

    Private Sub VeltaLiaFormEditPart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The grid formatting is applied once the form exists and again on each tab change.
        Me.uctLaborDataGridView.ReformatDataGridView()

    End Sub

#End Region 'Form Events

#Region " Tab Control Events "

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Me.uctLaborDataGridView.ReformatDataGridView()
    End Sub
#End Region 'Tab Control Events

#Region " List Price Events "

    Private Sub txtListPrice_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtListPrice.Validating
        ' An empty box passes validation, and RecalcPartPrices then treats it as 0.
        If Me.txtListPrice.Text.Trim = String.Empty Then Exit Sub

        Dim listPrice As Double
        ' Double.MinValue is the failure result. For text such as "abc", Parse returns it, and
        ' e.Cancel keeps focus in the box, so Validated and the recalculation do not run.
        listPrice = Global.Aldenor.Types.SwDouble.Parse(Me.txtListPrice.Text, Double.MinValue)
        If listPrice = Double.MinValue Then e.Cancel = True

    End Sub

    Private Sub txtListPrice_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtListPrice.Validated
        RecalcPartPrices()
    End Sub

#End Region 'List Price Events

#Region " Cost Multiplier Events "

    Private Sub txtCostMultiplier_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCostMultiplier.Validating
        If Me.txtCostMultiplier.Text.Trim = String.Empty Then Exit Sub

        Dim costMultiplier As Double
        ' The same check as the list price: blank text passes, and text that will not parse
        ' cancels validation.
        costMultiplier = Global.Aldenor.Types.SwDouble.Parse(Me.txtCostMultiplier.Text, Double.MinValue)
        If costMultiplier = Double.MinValue Then e.Cancel = True

    End Sub

    Private Sub txtCostMultiplier_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCostMultiplier.Validated
        RecalcPartPrices()
    End Sub

#End Region 'Cost Multiplier Events

#Region " Sell Price Multiplier Events "

    Private Sub txtSellPriceMultiplier_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSellPriceMultiplier.Validating
        If Me.txtSellPriceMultiplier.Text.Trim = String.Empty Then Exit Sub

        Dim sellPriceMultiplier As Double
        ' The same check again, so only parsable or blank sell multipliers reach RecalcPartPrices.
        sellPriceMultiplier = Global.Aldenor.Types.SwDouble.Parse(Me.txtSellPriceMultiplier.Text, Double.MinValue)
        If sellPriceMultiplier = Double.MinValue Then e.Cancel = True

    End Sub

    Private Sub txtSellPriceMultiplier_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSellPriceMultiplier.Validated
        RecalcPartPrices()
    End Sub

#End Region 'Sell Price Multiplier Events

#Region " Price Events "

    ''' <summary>
    ''' The three boxes are reparsed, with 0 for bad or blank text. For example, list 100, cost
    ''' multiplier 0.45 and sell multiplier 1.2 give a net cost of 45.00 and a sell price of 120.00
    ''' in currency format.
    ''' </summary>
    Private Sub RecalcPartPrices()

        Dim listPrice As Double = Global.Aldenor.Types.SwDouble.Parse(Me.txtListPrice.Text, 0)
        Dim costMultiplier As Double = Global.Aldenor.Types.SwDouble.Parse(Me.txtCostMultiplier.Text, 0)
        Dim sellPriceMultiplier As Double = Global.Aldenor.Types.SwDouble.Parse(Me.txtSellPriceMultiplier.Text, 0)

        ' The input boxes are overwritten with display text: currency, three decimals and two
        ' decimals. Later parses and the OK click read this formatted text.
        Me.txtListPrice.Text = listPrice.ToString("C2")
        Me.txtCostMultiplier.Text = costMultiplier.ToString("F3")
        Me.txtSellPriceMultiplier.Text = sellPriceMultiplier.ToString("F2")

        Me.txtNetCost.Text = (listPrice * costMultiplier).ToString("C2")
        Me.txtSellPrice.Text = (listPrice * sellPriceMultiplier).ToString("C2")

    End Sub

#End Region 'Price Events

End Class
