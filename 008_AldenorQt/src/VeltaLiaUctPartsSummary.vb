' Shows material totals for the part manager's node: list price, net cost, sell price, part count
' and margin. It first shows them for this system alone or with its sub systems, then again for
' all typical systems when the node's TypicalOf count exceeds one. Call Initialize first, because
' RefreshSummary reads PartManager.QtNode. Setting IncludeChildParts also triggers a refresh, so
' it needs PartManager to be set too.
Imports Aldenor.Qt.Node.Parts
Imports Aldenor.DsClasses.Qt
Imports Aldenor.Data.Qt
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Catalog
Imports Aldenor.Types

Public Class VeltaLiaUctPartsSummary

    ' --------------------------------------------------------------------------------------------------------
    ' PUBLIC INTERFACE
    ' --------------------------------------------------------------------------------------------------------
#Region " PUBLIC Properties "

    Public Property PartManager() As VeltaLiaPartManager
        Get
            Return mvarPartManager
        End Get
        Set(ByVal value As VeltaLiaPartManager)
            mvarPartManager = value
        End Set
    End Property

    ''' <summary>
    ''' Changing this value rebuilds both totals groups, so it decides whether child parts count
    ''' toward every figure shown.
    ''' </summary>
    Public Property IncludeChildParts() As Boolean
        Get
            Return mvarIncludeChildParts
        End Get
        Set(ByVal value As Boolean)
            ' Assigning the same value again returns early and skips a refresh.
            If mvarIncludeChildParts = value Then Exit Property
            mvarIncludeChildParts = value
            Me.RefreshSummary()
        End Set
    End Property

#End Region
#Region " PUBLIC Methods "

    Public Sub Initialize(ByVal qtPartManager As VeltaLiaPartManager)

        Me.PartManager = qtPartManager

        Me.RefreshSummary()

    End Sub

    ''' <summary>
    ''' Reads the node's totals and writes them as formatted text: currency with two decimals and
    ''' counts with digit grouping.
    ''' </summary>
    Public Sub RefreshSummary()
        Dim typicalOf As Integer
        ' A False second argument requests totals for a single system, not multiplied by
        ' TypicalOf.
        Dim this As VeltaLiaSystemTotals = Me.PartManager.QtNode.GetSystemTotals(Me.IncludeChildParts, False)
        grpThisSystemAndSubsystems.Text = SwString.IIf(Me.IncludeChildParts, "This System and Sub Systems", "This System")

        Me.txtTotalListPrice.Text = this.MaterialListPrice.ToString("C2")
        Me.txtTotalNetCost.Text = this.MaterialNetCost.ToString("C2")
        Me.txtTotalEstimatePrice.Text = this.MaterialSellPrice.ToString("C2")
        Me.txtTotalPartCount.Text = this.TotalPartCount.ToString("N0")

        ' Margin is (sell - net) / sell. For example, a sell of 200 and a net of 150 gives 0.25,
        ' shown as 25.00%. A sell price of zero or less leaves the field blank to avoid dividing
        ' by zero.
        If this.MaterialSellPrice > 0 Then
            Me.txtMaterialMargin.Text = ((this.MaterialSellPrice - this.MaterialNetCost) / this.MaterialSellPrice).ToString("P2")
        Else
            Me.txtMaterialMargin.Text = String.Empty
        End If

        typicalOf = Me.PartManager.QtNode.TypicalOf.Value

        ' A count of one or less hides the second group, and its fields are not updated.
        If typicalOf > 1 Then

            Me.grpMultipliedByTypical.Visible = True
            Me.grpMultipliedByTypical.Text = "Total of " & typicalOf.ToString & " Typical Systems"

            ' Reuses the same variable for the totals of all typical systems, which the group
            ' caption reports.
            this = Me.PartManager.QtNode.GetSystemTotals(Me.IncludeChildParts, True)

            Me.txtTypicalOfListPrice.Text = this.MaterialListPrice.ToString("C2")
            Me.txtTypicalOfNetCost.Text = this.MaterialNetCost.ToString("C2")
            Me.txtTypicalOfEstimatePrice.Text = this.MaterialSellPrice.ToString("C2")
            Me.txtTypicalOfPartCount.Text = this.TotalPartCount.ToString("N0")

            If this.MaterialSellPrice > 0 Then
                Me.txtTypicalOfMaterialMargin.Text = ((this.MaterialSellPrice - this.MaterialNetCost) / this.MaterialSellPrice).ToString("P2")
            Else
                Me.txtTypicalOfMaterialMargin.Text = String.Empty
            End If

        Else

            Me.grpMultipliedByTypical.Visible = False

        End If


    End Sub

#End Region
    ' --------------------------------------------------------------------------------------------------------
    ' PRIVATE MEMBERS
    ' --------------------------------------------------------------------------------------------------------
#Region " PRIVATE Variables "

    Private mvarPartManager As VeltaLiaPartManager
    Private mvarIncludeChildParts As Boolean

#End Region

End Class
