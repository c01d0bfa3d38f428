' Fills a summary panel with estimate cost, sell price and margin figures taken from the system
' totals of the part manager's node, with labor and contractor dollars split out by the labor
' codes. Initialize stores the part manager and labor codes and then calls RefreshSummary. Any
' later change of IncludeChildParts also calls RefreshSummary, so the display follows the current
' setting. When the node's typical count is above one, a second group is filled from a second
' totals request. A button opens a labor totals dialog that uses the same inputs.
Imports Aldenor.Qt.Node.Parts
Imports Aldenor.Types

Public Class VeltaLiaUctEstimateSummary
    Private mvarPartManager As VeltaLiaPartManager
    Private mvarLaborCodes As VeltaLiaLaborCodeList
    ''' <summary>
    ''' Starts as False, so setting IncludeChildParts to False on a new instance is not a change and
    ''' does not trigger a refresh.
    ''' </summary>
    Private mvarIncludeChildParts As Boolean

    Public Property PartManager() As VeltaLiaPartManager
        Get
            Return mvarPartManager
        End Get
        Set(ByVal value As VeltaLiaPartManager)
            mvarPartManager = value
        End Set
    End Property

    Public Property LaborCodes() As VeltaLiaLaborCodeList
        Get
            Return mvarLaborCodes
        End Get
        Set(ByVal value As VeltaLiaLaborCodeList)
            mvarLaborCodes = value
        End Set
    End Property

    Public Property IncludeChildParts() As Boolean
        Get
            Return mvarIncludeChildParts
        End Get
        Set(ByVal value As Boolean)
            ' Only a real change triggers a refresh. Because it refreshes, changing this before
            ' Initialize throws.
            If mvarIncludeChildParts <> value Then
                mvarIncludeChildParts = value
                Me.RefreshSummary()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Both references are stored before the refresh reads them, and calling this again replaces
    ''' them and redraws every figure.
    ''' </summary>
    Public Sub Initialize(ByVal qtPartManager As VeltaLiaPartManager, ByVal laborCodes As VeltaLiaLaborCodeList)

        Me.PartManager() = qtPartManager
        Me.LaborCodes = laborCodes

        Me.RefreshSummary()
    End Sub

    ''' <summary>
    ''' Builds every figure from the node totals and labor codes; nothing is kept between calls
    ''' except the text the controls already show.
    ''' </summary>
    Public Sub RefreshSummary()

        Dim systemTotals As VeltaLiaSystemTotals
        Dim labor As Double, laborSellPrice As Double
        Dim contractorCost As Double, contractorSellPrice As Double
        Dim totalCost As Double, totalSellPrice As Double
        Dim margin As Double
        Dim typicalOf As Integer

        ' PartManager and its QtNode must be set first, so call Initialize before this; otherwise
        ' this line throws a NullReferenceException.
        systemTotals = Me.PartManager.QtNode.GetSystemTotals(Me.IncludeChildParts, False)
        ' The four outputs are set to zero so each GetTotalDollars call starts from zero and not
        ' from an earlier pass's values.
        labor = 0 : laborSellPrice = 0
        contractorCost = 0 : contractorSellPrice = 0
        systemTotals.LaborFactorTotals.GetTotalDollars(Me.LaborCodes, labor, laborSellPrice, contractorCost, contractorSellPrice)

        ' Each total adds its material, labor and contractor parts; for example, material 500,
        ' labor 200 and contractor 50 give a total cost of 750.
        totalCost = systemTotals.MaterialNetCost + labor + contractorCost
        totalSellPrice = systemTotals.MaterialSellPrice + laborSellPrice + contractorSellPrice

        ' This heading is the default, and it is replaced by the system heading when the typical
        ' group is shown.
        Me.grpThisSystemAndSubsystems.Text = "Estimate Summary"
        Me.txtNetMaterialCost.Text = systemTotals.MaterialNetCost.ToString("C2")
        Me.txtLaborCost.Text = labor.ToString("C2")
        Me.txtContractorCost.Text = contractorCost.ToString("C2")
        Me.txtTotalCost.Text = totalCost.ToString("C2")
        Me.txtMaterialSellPrice.Text = systemTotals.MaterialSellPrice.ToString("C2")
        Me.txtLaborSellPrice.Text = laborSellPrice.ToString("C2")
        Me.txtContractorSellPrice.Text = contractorSellPrice.ToString("C2")
        Me.txtTotalSellPrice.Text = totalSellPrice.ToString("C2")
        ' A sell price of zero or below leaves the margin blank rather than dividing by it.
        ' Example: sell 1000, cost 750 gives (1000 - 750) / 1000 = 25.00%.
        If totalSellPrice > 0 Then
            Me.txtMargin.Text = ((totalSellPrice - totalCost) / totalSellPrice).ToString("P2")
        Else
            Me.txtMargin.Text = String.Empty
        End If

        ' The count is read from the same node whose totals were just used, so both groups
        ' describe one system.
        typicalOf = Me.PartManager.QtNode.TypicalOf.Value
        ' A count of 1 or less hides the multiplied group.
        If typicalOf > 1 Then
            Me.grpMultipliedByTypical.Visible = True
            Me.grpMultipliedByTypical.Text = "Total of " & typicalOf.ToString() & " Typical Systems"

            ' The typical group is filled from these totals. The labor figures are recomputed from
            ' these totals.
            systemTotals = Me.PartManager.QtNode.GetSystemTotals(Me.IncludeChildParts, True)
            labor = 0 : laborSellPrice = 0
            contractorCost = 0 : contractorSellPrice = 0
            systemTotals.LaborFactorTotals.GetTotalDollars(Me.LaborCodes, labor, laborSellPrice, contractorCost, contractorSellPrice)
            totalCost = systemTotals.MaterialNetCost + labor + contractorCost
            totalSellPrice = systemTotals.MaterialSellPrice + laborSellPrice + contractorSellPrice

            ' The heading names sub systems only when child parts were included in the totals.
            Me.grpThisSystemAndSubsystems.Text = SwString.IIf(Me.IncludeChildParts, "This System and Sub Systems", "This System")

            Me.txtTypMaterialListPrice.Text = systemTotals.MaterialListPrice.ToString("C2")
            Me.txtTypNetMaterialCost.Text = systemTotals.MaterialNetCost.ToString("C2")
            Me.txtTypLaborCost.Text = labor.ToString("C2")
            Me.txtTypTotalCost.Text = totalCost.ToString("C2")
            Me.txtTypMaterialSellPrice.Text = systemTotals.MaterialSellPrice.ToString("C2")
            Me.txtTypLaborSellPrice.Text = laborSellPrice.ToString("C2")
            Me.txtTypTotalSellPrice.Text = totalSellPrice.ToString("C2")
            If totalSellPrice > 0 Then
                Me.txtTypMargin.Text = ((totalSellPrice - totalCost) / totalSellPrice).ToString("P2")
            Else
                Me.txtTypMargin.Text = String.Empty
            End If
        Else
            ' The hidden typical text boxes keep whatever an earlier refresh wrote to them.
            Me.grpMultipliedByTypical.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' The dialog gets the same part manager, labor codes and child-part setting as this summary,
    ''' and Initialize is called on it before the setting is copied.
    ''' </summary>
    Private Sub btnShowLaborDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim form As VeltaLiaFormLaborTotals

        form = New VeltaLiaFormLaborTotals

        form.Initialize(mvarPartManager, Me.LaborCodes)
        form.IncludeChildParts = Me.IncludeChildParts
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        form.ShowDialog()
        form.Dispose()

    End Sub
End Class
