' Evaluates condition and text expressions against a shared symbol table, works out which logical
' points are required, allocates them to each controller configuration and optional SLink, and
' builds the rows for choosing satellite point types. The SwExpressionEvaluateParameters object is
' the common thread: CalculatePoints writes the AICount-style totals into it,
' AllocatePointsToConfigurations writes the cfg…possible flags,
' CalculateSLinksCreatePropertyValues writes the slink…possible flags, and later conditions can
' read them. CurrentConfiguration is chosen by GetCurrentConfiguration from the
' ControllerConfiguration symbol. It decides which satellite rows UpdateSatellitePointControls
' shows and which satellite types CalculatePoints adds to its totals.
' PreformatSatellitePointControls must build the row controls before any satellite update has an
' effect, and user edits in those rows flow back into the configuration's point info through the
' event handlers.
Imports Aldenor.Data.Expressions
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Xml
Imports System.Web.HttpUtility

Namespace Prometheus
Partial Public Class VeltaLiaFormPrometheus
    Inherits System.Windows.Forms.Form

#Region "Expression Evaluation Routines"

    ''' <summary>
    ''' Combines a list of conditions with logical AND and stops at the first false result or the
    ''' first evaluation error. Empty strings are skipped, so an empty list, or one holding only
    ''' empty strings, yields True and leaves strError as the caller passed it. On an error the
    ''' failing condition text comes back through strErrorExpression and False is returned, so
    ''' callers must test strError to tell an error from a false condition.
    ''' </summary>
    Public Function EvaluateConditionsBoolean(ByVal listConditions As List(Of String),
            ByVal params As SwExpressionEvaluateParameters, ByRef strError As String,
            Optional ByRef strErrorExpression As String = "") As Boolean

        Dim boolReturn As Boolean
        Dim strCondition As String

        boolReturn = True
        For Each strCondition In listConditions
            If strCondition <> String.Empty Then
                ' boolReturn is always True on entry here because any False exits below, so the
                ' And simply takes this condition's result.
                boolReturn = boolReturn And EvaluateConditionBoolean(strCondition, params, strError)
                If strError <> String.Empty Then
                    strErrorExpression = strCondition
                    Return False
                End If
                If boolReturn = False Then
                    Return False
                End If
            End If
        Next
        Return boolReturn

    End Function

    ''' <summary>
    ''' Evaluates one expression and coerces its result to Boolean; an error variant yields False
    ''' with the variant's string value as the message, and any other result clears strError.
    ''' </summary>
    Public Function EvaluateConditionBoolean(ByVal strCondition As String,
            ByVal params As SwExpressionEvaluateParameters, ByRef strError As String) As Boolean

        Dim express As SwExpression
        Dim var As SwVariant

        express = New SwExpression()
        var = SwExpression.Evaluate(strCondition, params)
        If var.VariantType <> SwVariantType.swVariantError Then
            strError = String.Empty
            ' Results that are not already Boolean, such as numbers or strings, are converted by
            ' SwVariant's own casting rules.
            Return var.CastTo(SwVariantType.swVariantBoolean, "", -1, -1).ValBoolean
        Else
            strError = var.ValString
            Return False
        End If
    End Function

    ''' <summary>
    ''' Evaluates one expression and returns its value as text through SwVariant.ToString, clearing
    ''' strError on success. An empty return cannot by itself tell an error from a result that
    ''' prints as empty, so callers should test strError.
    ''' </summary>
    Public Function EvaluateExpression(ByVal strExpression As String,
            params As SwExpressionEvaluateParameters, ByRef strError As String) As String

        Dim express As New SwExpression
        Dim var As SwVariant

        var = SwExpression.Evaluate(strExpression, params)
        ' On an error the message is returned through strError and the result string is empty.
        If var.VariantType <> SwVariantType.swVariantError Then
            strError = String.Empty
            Return var.ToString
        Else
            strError = var.CastTo(SwVariantType.swVariantString, "", -1, -1).ValString
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Replaces each &lt;% expression %&gt; tag in strSource with the text of its evaluated result
    ''' and copies all other text unchanged, scanning left to right and consuming strSource as it
    ''' goes. Evaluation errors are not reported separately; whatever the result's ToString gives is
    ''' inserted in place of the tag. For "A&lt;%1+2%&gt;B", the first pass finds the tag at
    ''' position 2, emits "A", evaluates "1+2" and leaves "B" as the remaining source, and the
    ''' second pass appends "B".
    ''' </summary>
    Public Function EvaluateAndSubstituteInString(ByVal strSource As String, ByVal params As SwExpressionEvaluateParameters) As String

        Dim intPos1 As Integer
        Dim intPos2 As Integer
        Dim boolDone As Boolean
        Dim strReturn As String
        Dim strExpression As String

        strReturn = String.Empty
        Do Until boolDone = True
            intPos1 = InStr(strSource, "<%")
            If intPos1 > 0 Then
                strReturn &= SwString.StrLeft(strSource, intPos1 - 1)
                ' The search for the closing tag starts just past the opening "<%", so "<%%>" is
                ' read as an empty expression rather than one that overlaps the opening tag.
                intPos2 = InStr(intPos1 + 2, strSource, "%>")
                If intPos2 > 0 Then
                    ' The expression starts two characters after the opening tag and spans intPos2
                    ' - intPos1 - 2 characters. With the tag at 2 and "%>" at 7 in "A<%1+2%>B",
                    ' that is Mid(source, 4, 3) = "1+2", and Trim removes padding such as "<% x
                    ' %>".
                    strExpression = Mid(strSource, intPos1 + 2, intPos2 - intPos1 - 2).Trim()
                    ' Mid with only a start position keeps everything after "%>", so the next pass
                    ' searches only the unprocessed remainder.
                    strSource = Mid(strSource, intPos2 + 2)
                    strReturn &= SwExpression.Evaluate(strExpression, params).ToString
                Else
                    ' With no closing tag, the text after the unmatched "<%" is dropped and only
                    ' this marker is appended before the loop ends.
                    strReturn &= "{Missing End %> tag}"
                    boolDone = True
                End If
            Else
                strReturn &= strSource
                boolDone = True
            End If
        Loop
        Return strReturn

    End Function

#End Region

#Region "Point List Adjuster Functions and Routines"

    ''' <summary>
    ''' Marks each logical point as required or not by evaluating its conditions, then counts the
    ''' required points by type. It adds the satellite points whose current type is set in the
    ''' current configuration and publishes the four totals as AICount, AOCount, DICount and DOCount
    ''' symbols, then shows them and rebinds both grids. It exits at the first condition error.
    ''' Points before the failing one already have IsRequired updated and later ones keep their old
    ''' value, while no symbols or display are changed.
    ''' </summary>
    Public Sub CalculatePoints(ByVal params As SwExpressionEvaluateParameters,
            ByRef strError As String, Optional ByRef strErrorExpression As String = "")

        Dim intAICount As Integer
        Dim intDICount As Integer
        Dim intAOCount As Integer
        Dim intDOCount As Integer

        intAICount = 0
        intAOCount = 0
        intDICount = 0
        intDOCount = 0

        Dim lp As LogicalPointInfo
        Dim boolRequired As Boolean

        ' Calculate logical points
        For Each lp In Me.Points
            boolRequired = EvaluateConditionsBoolean(lp.Conditions, params, strError, strErrorExpression)
            If strError <> String.Empty Then Exit Sub
            lp.IsRequired = boolRequired
            If boolRequired Then
                ' Only the four type codes are counted; a point with any other PointType is still
                ' marked required but adds to no total.
                Select Case lp.PointType
                    Case "AI"
                        intAICount += 1
                    Case "AO"
                        intAOCount += 1
                    Case "DI"
                        intDICount += 1
                    Case "DO"
                        intDOCount += 1
                End Select
            End If
        Next

        ' Calculate Satellite points to determine if enough available for allocation
        If Not CurrentConfiguration Is Nothing Then
            ' Satellite rows count through SatelliteTypeCurrent, which UpdateSatellitePointValues
            ' sets from the row combo box and UpdateSatellitePointControls clears for unavailable
            ' or in-use points. For example, three required AI logical points plus one satellite
            ' row set to AI give AICount = 4.
            Dim cpi As ConfigurationPhysicalPointInfo
            For Each cpi In CurrentConfiguration.SatellitePointInfo
                Select Case cpi.SatelliteTypeCurrent
                    Case "AI"
                        intAICount += 1
                    Case "AO"
                        intAOCount += 1
                    Case "DI"
                        intDICount += 1
                    Case "DO"
                        intDOCount += 1
                End Select
            Next
        End If

        ' Load variables into symbol table
        params.SymbolTableVariantCollection.Add(New SwVariant(intAICount), "AICount")
        ' Together with AICount, these names become variables that later expressions evaluated
        ' with the same params can read.
        params.SymbolTableVariantCollection.Add(New SwVariant(intAOCount), "AOCount")
        params.SymbolTableVariantCollection.Add(New SwVariant(intDICount), "DICount")
        params.SymbolTableVariantCollection.Add(New SwVariant(intDOCount), "DOCount")

        ' Tell the user how many points needed for each configuration
        Dim pc As PointCounts
        pc = New PointCounts()
        pc.AI = intAICount
        pc.DI = intDICount
        pc.AO = intAOCount
        pc.[DO] = intDOCount

        Me.lblPointCountNeeded.Text = "AI: " & (intAICount).ToString _
                & "   DI: " & (intDICount).ToString _
                & "   AO: " & (intAOCount).ToString _
                & "    DO: " & (intDOCount).ToString

        ' Update conditons and points datagrids
        Me.dgvConfigurations.DataSource = Me.Configurations.ToDataTable()
        ' Sorting is switched off again after each rebind because the grid receives a new
        ' DataTable every time.
        SwDataGridView.DisableColumnSorting(Me.dgvConfigurations)

        Dim cpil As ConfigurationPhysicalPointInfoList
        cpil = Nothing
        ' Without a current configuration the point table is built from Nothing, so no satellite
        ' point info is passed to it.
        If Not Me.CurrentConfiguration Is Nothing Then cpil = Me.CurrentConfiguration.SatellitePointInfo
        Me.dgvPointList.DataSource = Me.Points.ToDataTable(cpil)
        SwDataGridView.DisableColumnSorting(Me.dgvPointList)

    End Sub

    ''' <summary>
    ''' Recomputes for every configuration whether the logical points can be allocated to it, and
    ''' stores the result as a cfg&lt;Name&gt;possible symbol; configuration "X" gives
    ''' "cfgXpossible". Every configuration is reset first. If a run stops on an error, the failing
    ''' configuration and the ones after it stay marked not possible with no allocation, and the
    ''' configuration grid is not refreshed.
    ''' </summary>
    Public Sub AllocatePointsToConfigurations(params As SwExpressionEvaluateParameters, ByRef strError As String)

        Dim cc As ConfigurationInfo
        Dim ca As ConfigurationAllocation

        For Each cc In Me.Configurations
            cc.Allocation = Nothing
            cc.IsPossibleByAllocation = False
            ' The table is addressed by SLink index from 0 to SLinks.Count, where 0 stands for no
            ' SLink.
            cc.Allocations = New ConfigurationAllocationTable(SLinks.Count)
        Next

        For Each cc In Me.Configurations
            ' A configuration without SLinks gets a single allocation stored in Allocation. Its
            ' Allocations table receives no entries here, so CalculateSLinksCreatePropertyValues
            ' reports every SLink as not possible for it.
            If cc.SLinkCount = 0 Then
                ca = ConfigurationAllocation.AllocateLogicalPointsToConfiguration(Me.Points, cc, Nothing, strError)
                If strError <> String.Empty Then
                    strError = "Unable to allocate points for configuration '" & cc.ConfigurationName & "': " & strError
                    Exit Sub
                End If
                cc.Allocation = ca
                cc.IsPossibleByAllocation = ca.IsPossible
                cc.IsNotPossibleMessage = ca.IsNotPossibleMessage

                Dim strVariableName As String

                strVariableName = "cfg" & cc.ConfigurationName & "possible"
                ' Removing first replaces any flag left by an earlier run with the new value.
                params.SymbolTableVariantCollection.Remove(strVariableName)
                params.SymbolTableVariantCollection.Add(New SwVariant(cc.IsPossibleByAllocation), strVariableName)

            Else
                ' Iterate through each slink
                For intSLink As Integer = 0 To Me.SLinks.Count
                    ' Index 0 tries the allocation with no SLink, and each later index tries
                    ' SLinks(index - 1). The configuration counts as possible if any one of these
                    ' allocations is possible, and IsNotPossibleMessage is set only in the
                    ' single-allocation branch above.
                    Dim si As VeltaLiaPrometheusSLinkInfo
                    If intSLink = 0 Then
                        si = Nothing
                    Else
                        si = Me.SLinks(intSLink - 1)
                    End If
                    ca = ConfigurationAllocation.AllocateLogicalPointsToConfiguration(Me.Points, cc, si, strError)
                    If strError <> String.Empty Then
                        strError = "Unable to allocate points for configuration '" & cc.ConfigurationName & "' (SLink=" & intSLink.ToString & "): " & strError
                        Exit Sub
                    End If
                    cc.Allocations(intSLink) = ca
                    If Not cc.IsPossibleByAllocation AndAlso ca.IsPossible Then cc.IsPossibleByAllocation = True
                Next

                Dim strVariableName As String

                strVariableName = "cfg" & cc.ConfigurationName & "possible"
                params.SymbolTableVariantCollection.Remove(strVariableName)
                params.SymbolTableVariantCollection.Add(New SwVariant(cc.IsPossibleByAllocation), strVariableName)

            End If
        Next

        ' Update datagrids
        Me.dgvConfigurations.DataSource = Me.Configurations.ToDataTable()
        SwDataGridView.DisableColumnSorting(Me.dgvConfigurations)

    End Sub

    ''' <summary>
    ''' Publishes the slink…possible flags for the configuration named by the
    ''' ControllerConfiguration symbol. When no configuration has that name the flags are still
    ''' written, all as False, and only a missing symbol is reported as an error. The flags come
    ''' from the Allocations that AllocatePointsToConfigurations fills, so that must run first.
    ''' </summary>
    Public Sub CalculateSLinks(params As SwExpressionEvaluateParameters, ByRef strError As String,
            Optional ByRef strErrorExpression As String = "")

        Dim var As SwVariant
        Dim cc As ConfigurationInfo
        Dim strConfig As String

        var = params.SymbolTableVariantCollection("ControllerConfiguration")
        If var Is Nothing Then
            strError = "Cannot find value for 'ControllerConfiguration' property"
            Exit Sub
        End If
        strConfig = var.ValString
        For Each cc In Me.Configurations
            If cc.ConfigurationName = strConfig Then
                CalculateSLinksCreatePropertyValues(params, cc)
                Exit Sub
            End If
        Next

        CalculateSLinksCreatePropertyValues(params, Nothing)

    End Sub

    ''' <summary>
    ''' Writes one Boolean symbol per SLink index. Index 0 is "slinkNonepossible", and index n is
    ''' "slink" plus the PartName of SLinks(n - 1), so a part named "A" gives "slinkApossible". The
    ''' value is the IsPossible of that index's allocation, or False when config is Nothing or has
    ''' no allocation at that index.
    ''' </summary>
    Public Sub CalculateSLinksCreatePropertyValues(params As SwExpressionEvaluateParameters, _
        config As ConfigurationInfo)

        For intSLinkNumber As Integer = 0 To Me.SLinks.Count
            Dim boolSLinkPossible As Boolean
            If Not config Is Nothing AndAlso config.Allocations(intSLinkNumber) IsNot Nothing Then
                boolSLinkPossible = config.Allocations(intSLinkNumber).IsPossible
            Else
                boolSLinkPossible = False
            End If

            Dim strVariableName As String

            If intSLinkNumber = 0 Then
                strVariableName = "slinkNonepossible"
            Else
                Dim slink As VeltaLiaPrometheusSLinkInfo
                slink = Me.SLinks(intSLinkNumber - 1)
                strVariableName = "slink" & slink.PartName & "possible"
            End If

            params.SymbolTableVariantCollection.Remove(strVariableName)
            params.SymbolTableVariantCollection.Add(New SwVariant(boolSLinkPossible), strVariableName)

        Next

    End Sub

    ''' <summary>
    ''' Picks CurrentConfiguration by the name held in the ControllerConfiguration symbol, or clears
    ''' it when params is Nothing; strError is not assigned. CalculatePoints and
    ''' UpdateSatellitePointControls both read the configuration it chooses.
    ''' </summary>
    Public Sub GetCurrentConfiguration(params As SwExpressionEvaluateParameters, ByRef strError As String)

        Dim cc As ConfigurationInfo = Nothing
        Dim strConfigName As String

        If Not params Is Nothing Then
            strConfigName = params.GetSymbolValue("ControllerConfiguration").ValString()
            Me.CurrentConfiguration = Me.Configurations.FindByConfigurationName(strConfigName)
        Else
            Me.CurrentConfiguration = Nothing
        End If

    End Sub


#End Region

#Region "Satellite Point Routines"

    ''' <summary>
    ''' Only rebuilds the satellite rows for the current configuration; strError and
    ''' strErrorExpression are not assigned.
    ''' </summary>
    Public Sub ConfigureSatellitePointsForConfiguration(ByVal params As SwExpressionEvaluateParameters,
            ByRef strError As String, Optional ByRef strErrorExpression As String = "")

        ' Make the right number of rows for selecting the type of point for this Satellites card
        UpdateSatellitePointControls(params)

    End Sub

    ' Screen design routine - run once
    Public Sub PreformatSatellitePointControls()
        ' Builds the satellite rows by cloning the first template row. It measures row spacing
        ' from the two template combo boxes, finds the largest satellite point count over all
        ' configurations, and creates a label, combo box, name box and description box for each
        ' row. The template row is hidden, and clone row 0 sits exactly on top of it.
        Dim ccfg As ConfigurationInfo

        ' Without configurations no rows are built here.
        If Me.Configurations Is Nothing Then Exit Sub
        ' The flag makes UpdateSatellitePointValues ignore selection events raised while rows are
        ' created and filled, so no configuration is overwritten.
        mvarSatellitePointDisableControlEvents = True
        ' Capture distance between starter rows
        mintSatellitePointControlsDeltaY = cbxSatPtsEnabledType2.Top - cbxSatPtsEnabledType1.Top
        ' Remove second combo box, as it is cloned to make all others
        panSatellitePoints.Controls.Remove(cbxSatPtsEnabledType2)
        ' Labels default to not visible
        lblSatPtsPointName1.Visible = False
        cbxSatPtsEnabledType1.Visible = False
        txtSatPtsPointName1.Visible = False
        txtSatPtsPointDescription1.Visible = False

        ' 1. Find largest number of satellite pts for a controller configuration
        For Each ccfg In Me.Configurations
            ' The maximum is taken against the field's current value, so it never shrinks if this
            ' runs again.
            Me.mintSatellitePointMaxInConfigurations = Math.Max(Me.mintSatellitePointMaxInConfigurations, ccfg.SatellitePointInfo.Count)
        Next
        ' 2. Create control arrays
        ReDim Me.SatellitePointControls(Me.mintSatellitePointMaxInConfigurations)
        ' 3. Duplicate rows in columns
        Dim lblNew As Label
        Dim cbxNew As ComboBox
        Dim txtNew As TextBox
        ' ReDim with the maximum as upper bound gives maximum + 1 rows, indexed 0 to maximum, and
        ' this loop fills every one; rows beyond a configuration's count are hidden later.
        For intIndex As Integer = 0 To Me.mintSatellitePointMaxInConfigurations
            ' 3.1. Name Labels
            lblNew = New Label
            PositionSatellitePointControl(Me.lblSatPtsPointName1, lblNew, Me.mintSatellitePointControlsDeltaY, intIndex)
            lblNew.TextAlign = ContentAlignment.MiddleRight
            Me.SatellitePointControls(intIndex).PointNameLabel = lblNew
            Me.panSatellitePoints.Controls.Add(lblNew)
            ' 3.2. Type Selection
            cbxNew = New ComboBox
            PositionSatellitePointControl(Me.cbxSatPtsEnabledType1, cbxNew, Me.mintSatellitePointControlsDeltaY, intIndex)
            Me.SatellitePointControls(intIndex).EnabledTypeComboBox = cbxNew
            cbxNew.DropDownStyle = ComboBoxStyle.DropDownList
            ' All combo boxes share one handler, which finds its row by comparing the sender with
            ' each row's combo box.
            AddHandler cbxNew.SelectedIndexChanged, AddressOf cbxSatPtsEnabledType_SelectedIndexChanged
            Me.panSatellitePoints.Controls.Add(cbxNew)
            ' 3.3. Point Name
            txtNew = New TextBox
            PositionSatellitePointControl(Me.txtSatPtsPointName1, txtNew, Me.mintSatellitePointControlsDeltaY, intIndex)
            Me.SatellitePointControls(intIndex).PointNameTextBox = txtNew
            ' Text boxes report on LostFocus rather than on each keystroke, so a name or
            ' description is stored when the user leaves the box.
            AddHandler txtNew.LostFocus, AddressOf txtSatPtsPointName_TextChanged
            Me.panSatellitePoints.Controls.Add(txtNew)
            ' 3.4. Point Description
            txtNew = New TextBox
            PositionSatellitePointControl(Me.txtSatPtsPointDescription1, txtNew, Me.mintSatellitePointControlsDeltaY, intIndex)
            ' Only the description column stretches with the panel width.
            txtNew.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
            AddHandler txtNew.LostFocus, AddressOf txtSatPtsPointDescription_TextChanged
            Me.SatellitePointControls(intIndex).PointDescriptionTextBox = txtNew
            Me.panSatellitePoints.Controls.Add(txtNew)
        Next

        ' When CurrentConfiguration is Nothing this hides every row, leaving the panel empty until
        ' a configuration is chosen.
        Me.UpdateSatellitePointControls(Nothing)
        Me.mvarSatellitePointDisableControlEvents = False

    End Sub

    ''' <summary>
    ''' Copies the template's position and size and moves the copy down by intRowNumber row
    ''' spacings. With a template at Top 40 and spacing 28, row 2 lands at Top 96.
    ''' </summary>
    Private Sub PositionSatellitePointControl(ByVal ctlMaster As Control, ByVal ctlToMove As Control, ByVal intDeltaY As Integer, ByVal intRowNumber As Integer)

        ctlToMove.Left = ctlMaster.Left
        ctlToMove.Top = ctlMaster.Top + intRowNumber * intDeltaY
        ctlToMove.Width = ctlMaster.Width
        ctlToMove.Height = ctlMaster.Height

    End Sub

    ''' <summary>
    ''' Shows one row per satellite point of the current configuration, and hides every other row
    ''' and empties its combo box. For each shown row it decides which choices are allowed. An
    ''' invalid point gets "Not Available", and a point the allocation already gave a logical point
    ''' gets "Point In Use". Otherwise the row gets "Not Set" plus one entry for each type that has
    ''' a rule, and the stored type, name and description are restored. Selection events still fire
    ''' during this, but the suppression flag stops them from writing back to the configuration.
    ''' </summary>
    Public Sub UpdateSatellitePointControls(params As SwExpressionEvaluateParameters)

        Dim cc As ConfigurationInfo
        Dim slink As VeltaLiaPrometheusSLinkInfo
        Dim intCountNeeded As Integer
        Dim intSLinkNumber As Integer
        Dim strLastSLink As String = String.Empty
        Dim boolMakeVisible As Boolean
        Dim intIndex As Integer
        Dim cbxSatTypes As ComboBox
        Dim intConfigIndex As Integer
        Dim var As SwVariant
        Dim strSLinkLetter As String
        Dim cpi As ConfigurationPhysicalPointInfo
        Dim ppt As ControllerPhysicalPoint
        Dim intAllocationIndex As Integer = 0

        If Me.SatellitePointControls Is Nothing Then Exit Sub
        ' Intialize Screen
        Me.mvarSatellitePointDisableControlEvents = True
        cc = CurrentConfiguration
        intCountNeeded = 0
        ' Make screen controls visible, based on number needed
        If Not cc Is Nothing Then intCountNeeded = cc.SatellitePointInfo.Count
        For intIndex = 0 To Me.mintSatellitePointMaxInConfigurations
            boolMakeVisible = intIndex < intCountNeeded
            Me.SatellitePointControls(intIndex).MakeVisible(boolMakeVisible)
            If Not boolMakeVisible Then Me.SatellitePointControls(intIndex).EnabledTypeComboBox.Items.Clear()
        Next
        ' Make column headers visible if needed
        boolMakeVisible = intCountNeeded > 0
        Me.lblSatPtsHeading1.Visible = boolMakeVisible
        Me.lblSatPtsHeading2.Visible = boolMakeVisible
        Me.lblSatPtsHeading3.Visible = boolMakeVisible

        If Not cc Is Nothing Then

            ' The SLinkSensor symbol names the fitted SLink part. Its SLinkID selects the
            ' Allocations entry to check, and entry 0, the no-SLink allocation, is used when no
            ' part matches.
            strSLinkLetter = params.GetSymbolValue("SLinkSensor").ValString
            slink = Me.SLinks.FindByPartName(strSLinkLetter)

            intAllocationIndex = 0
            If Not slink Is Nothing Then intAllocationIndex = slink.SLinkID

            ' Make visible the desired number of needed source phsical point lists
            For intConfigIndex = 0 To intCountNeeded - 1

                ' Set data for current configuration points
                cpi = cc.SatellitePointInfo.Item(intConfigIndex)

                ' Update point label with configuration point name and type info
                Me.SatellitePointControls(intConfigIndex).PointNameLabel.Text = cpi.PhysicalPointName.ToString

                ' Update combobox
                cbxSatTypes = Me.SatellitePointControls(intConfigIndex).EnabledTypeComboBox
                cbxSatTypes.Items.Clear()
                If cpi.SatellitePointValid = False Then
                    cbxSatTypes.Items.Add(New SwListBoxItem("Not Available", ""))
                    cbxSatTypes.SelectedIndex = 0
                    cbxSatTypes.Enabled = False
                    ' Clearing the stored type keeps a blocked point out of CalculatePoints'
                    ' satellite totals.
                    cpi.SatelliteTypeCurrent = String.Empty
                Else
                    ' The allocation checked here matches how AllocatePointsToConfigurations
                    ' stored it: the single Allocation for configurations without SLinks,
                    ' otherwise the per-SLink table.
                    If cc.SLinkCount = 0 Then
                        ppt = cc.Allocation.GetPhysicalPoint(1, cpi.PhysicalPointName.PointType, cpi.PhysicalPointName.PointNumber, strLastSLink)
                    Else
                        ppt = cc.Allocations(intAllocationIndex).GetPhysicalPoint(1, cpi.PhysicalPointName.PointType, cpi.PhysicalPointName.PointNumber, strLastSLink)
                    End If
                    If Not ppt Is Nothing AndAlso ppt.LogicalPointAssigned IsNot Nothing Then
                        cbxSatTypes.Items.Add(New SwListBoxItem("Point In Use", ""))
                        cbxSatTypes.SelectedIndex = 0
                        cbxSatTypes.Enabled = False
                        cpi.SatelliteTypeCurrent = String.Empty
                    Else
                        ' "Not Set" carries an empty value, which the combo box handler treats as
                        ' no type and which keeps the row's text boxes disabled.
                        cbxSatTypes.Items.Add(New SwListBoxItem("Not Set", ""))
                        If cpi.SatelliteAITypeRule <> String.Empty Then
                            cbxSatTypes.Items.Add(New SwListBoxItem("AI - " & cpi.SatelliteAITypeRule, "AI"))
                        End If
                        If cpi.SatelliteDITypeRule <> String.Empty Then
                            cbxSatTypes.Items.Add(New SwListBoxItem("DI - " & cpi.SatelliteDITypeRule, "DI"))
                        End If
                        If cpi.SatelliteAOTypeRule <> String.Empty Then
                            cbxSatTypes.Items.Add(New SwListBoxItem("AO - " & cpi.SatelliteAOTypeRule, "AO"))
                        End If
                        If cpi.SatelliteDOTypeRule <> String.Empty Then
                            cbxSatTypes.Items.Add(New SwListBoxItem("DO - " & cpi.SatelliteDOTypeRule, "DO"))
                        End If
                        cbxSatTypes.SelectedIndex = 0
                        cbxSatTypes.Enabled = True
                    End If
                End If

                ' Disable text boxes until they are enabled
                Me.SatellitePointControls(intConfigIndex).PointNameTextBox.Enabled = False
                Me.SatellitePointControls(intConfigIndex).PointDescriptionTextBox.Enabled = False

                ' Update values associated with this point in controller configuration
                SwComboBox.SetValueText(Me.SatellitePointControls(intConfigIndex).EnabledTypeComboBox, _
                        cpi.SatelliteTypeCurrent, False, "")
                Me.SatellitePointControls(intConfigIndex).PointNameTextBox.Text = cpi.SatelliteTypeUserPointName
                Me.SatellitePointControls(intConfigIndex).PointDescriptionTextBox.Text = cpi.SatelliteTypeUserPointDescription

            Next intConfigIndex
        End If
        Me.mvarSatellitePointDisableControlEvents = False
    End Sub

    ''' <summary>
    ''' Copies row intPt's selected type value, name and description into the current
    ''' configuration's satellite point at the same index, so row index and SatellitePointInfo index
    ''' must stay aligned. It does nothing while the suppression flag is set or when no
    ''' configuration is current.
    ''' </summary>
    Private Sub UpdateSatellitePointValues(ByVal intPt As Integer)

        Dim sps As SatellitePointControlSet
        Dim strSelectedType As String

        If CurrentConfiguration Is Nothing Then Exit Sub
        If mvarSatellitePointDisableControlEvents Then Exit Sub
        sps = Me.SatellitePointControls(intPt)
        strSelectedType = SwComboBox.GetSelectedSwListBoxItemValue(sps.EnabledTypeComboBox)
        CurrentConfiguration.SatellitePointInfo(intPt).SatelliteTypeCurrent = strSelectedType
        CurrentConfiguration.SatellitePointInfo(intPt).SatelliteTypeUserPointName = sps.PointNameTextBox.Text
        CurrentConfiguration.SatellitePointInfo(intPt).SatelliteTypeUserPointDescription = sps.PointDescriptionTextBox.Text
        Exit Sub

    End Sub

    ''' <summary>
    ''' Packs the rows whose combo box holds a non-empty type into a SatelittePointsObject.
    ''' PointCount holds the number of such rows, and the three arrays are filled from index 1. For
    ''' rows typed "AI", blank and "DO", PointCount is 2, PointTypes(1) is "AI" and PointTypes(2) is
    ''' "DO". Blank rows are skipped, so a packed index need not equal the row index.
    ''' </summary>
    Private Function GetSatellitePointsObject() As SwVariantObject

        Dim intEnabledCount As Integer
        Dim satpts As SatelittePointsObject
        Dim listTypeNames As List(Of String)
        Dim listTypeUsernames As List(Of String)
        Dim listTypeUsercomments As List(Of String)
        Dim strType As String

        If Me.SatellitePointControls Is Nothing Then Return Nothing
        listTypeUsernames = New List(Of String)
        listTypeUsercomments = New List(Of String)
        listTypeNames = New List(Of String)
        ' Collect Type, Name, and Description, being sure to note blank types, but value
        For Each sps As VeltaLiaFormPrometheus.SatellitePointControlSet In Me.SatellitePointControls
            strType = SwComboBox.GetSelectedSwListBoxItemValue(sps.EnabledTypeComboBox)
            If strType <> String.Empty Then
                intEnabledCount += 1
                listTypeNames.Add(strType)
                listTypeUsernames.Add(sps.PointNameTextBox.Text)
                listTypeUsercomments.Add(sps.PointDescriptionTextBox.Text)
            End If
        Next
        ' Now build a new structure containing the data
        satpts = New SatelittePointsObject()
        satpts.MemberValues().Add(New SwVariant(intEnabledCount), "PointCount")
        ' ReDim with intEnabledCount as upper bound gives intEnabledCount + 1 elements, which the
        ' fill below uses from 1 upward, leaving element 0 empty.
        ReDim satpts.PointNames(intEnabledCount)
        ReDim satpts.PointDescriptions(intEnabledCount)
        ReDim satpts.PointTypes(intEnabledCount)
        For intIndex As Integer = 0 To intEnabledCount - 1
            satpts.PointNames(intIndex + 1) = listTypeUsernames(intIndex)
            satpts.PointDescriptions(intIndex + 1) = listTypeUsercomments(intIndex)
            satpts.PointTypes(intIndex + 1) = listTypeNames(intIndex)
        Next
        Return satpts

    End Function

#Region "Satellite Point Event Handlers"

    ''' <summary>
    ''' Finds the row whose combo box raised the event and enables its name and description boxes
    ''' only when a real type is chosen. It then stores the row's values and, when EnableRecalc is
    ''' set, reruns the question recalculation. When the event comes from
    ''' UpdateSatellitePointControls refilling the rows, only the enabling and the recalculation
    ''' take effect.
    ''' </summary>
    Private Sub cbxSatPtsEnabledType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cbxCalling As ComboBox
        Dim strSelectedValue As String

        cbxCalling = CType(sender, ComboBox)
        For intIndex As Integer = 0 To Me.SatellitePointControls.Length - 1
            Dim sps As SatellitePointControlSet
            sps = Me.SatellitePointControls(intIndex)
            If sps.EnabledTypeComboBox Is cbxCalling Then
                strSelectedValue = SwComboBox.GetSelectedSwListBoxItemValue(cbxCalling)
                sps.PointNameTextBox.Enabled = (strSelectedValue <> String.Empty)
                sps.PointDescriptionTextBox.Enabled = (strSelectedValue <> String.Empty)
                UpdateSatellitePointValues(intIndex)
                Exit For
            End If
        Next
        If Me.EnableRecalc = False Then Exit Sub
        RecalculateQuestionControls()

    End Sub

    ''' <summary>
    ''' Runs on LostFocus, finds the row by its name box and stores that row's values, then
    ''' recalculates when EnableRecalc is set.
    ''' </summary>
    Private Sub txtSatPtsPointName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtCalling As TextBox
        txtCalling = CType(sender, TextBox)
        For intIndex As Integer = 0 To Me.SatellitePointControls.Length - 1
            Dim sps As SatellitePointControlSet
            sps = Me.SatellitePointControls(intIndex)
            If sps.PointNameTextBox Is txtCalling Then
                UpdateSatellitePointValues(intIndex)
                Exit For
            End If
        Next
        If Me.EnableRecalc = False Then Exit Sub
        RecalculateQuestionControls()
    End Sub

    ''' <summary>
    ''' Works like the name handler but matches the description box; either box stores the whole
    ''' row, type included.
    ''' </summary>
    Private Sub txtSatPtsPointDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txtCalling As TextBox
        txtCalling = CType(sender, TextBox)
        For intIndex As Integer = 0 To Me.SatellitePointControls.Length - 1
            Dim sps As SatellitePointControlSet
            sps = Me.SatellitePointControls(intIndex)
            If sps.PointDescriptionTextBox Is txtCalling Then
                UpdateSatellitePointValues(intIndex)
                Exit For
            End If
        Next
        If Me.EnableRecalc = False Then Exit Sub
        RecalculateQuestionControls()
    End Sub

#End Region ' "Satellite Point Event Handlers"

#End Region ' Satellite Point Routines

#Region "System Id - Capture for communication with server"

    ''' <summary>
    ''' Reads the SystemID attribute of the SaveFileData element under the root of a saved file. The
    ''' file is first loaded and validated against the SaveFile.xsd schema taken from the running
    ''' assembly. A load or validation failure returns an empty string with a message naming the
    ''' file in strError. A missing root, element or attribute also returns an empty string but
    ''' leaves strError empty.
    ''' </summary>
    Public Shared Function GetSystemIDFromXmlFile(ByVal strFileNameFullPath As String, ByRef strError As String) As String

        Dim xr As SwXmlReader
        Dim xd As System.Xml.XmlDocument
        Dim xelRoot As System.Xml.XmlElement
        Dim xel As System.Xml.XmlElement
        Dim strID As String = String.Empty

        strError = String.Empty
        xr = New SwXmlReader()

        xd = xr.LoadAndValidate(strFileNameFullPath, "SaveFile.xsd", System.Reflection.Assembly.GetExecutingAssembly(), strError)
        If strError <> "" Then
            strError = "Unable to load '" & SwFile.FileSpecFileName(strFileNameFullPath) & "': " & strError
        Else
            xelRoot = xd.DocumentElement
            If xelRoot Is Nothing Then Return strID
            xel = Aldenor.Xml.SwXml.FindChildElementByName(xelRoot, "SaveFileData", False)
            If xel Is Nothing Then Return strID
            strID = Aldenor.Xml.SwXml.GetAttributeString(xel, "SystemID", "")
        End If
        Return strID

    End Function

#End Region

End Class
End Namespace
