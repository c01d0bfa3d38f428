' Shows a dialog for choosing a setup code for one valve and actuator pair, and optionally for
' applying it to several schedule rows at once. Initialize must run before the form is shown,
' because Load calls HidePanel1, which reads ValveMfgPartNumber through ValveIsSpecialCase.
' Initialize fills cbxSetups first, and LoadValidListOfAssemblies then compares each schedule
' row's pair against the combo's items. HidePanel1 and ShowPanel1 share Panel1Height, so the
' stored height set on collapse is the one restored on expand. After OK, the caller reads
' SelectedSetupCodeValue, ConfigureMultiple and SelectedRows.
Imports Aldenor.Data
Imports Aldenor.Dalvirix.Data
Imports Aldenor.Types

Public Class frmSetupCode

    ''' <summary>
    ''' Form widths used for non-F7 valves only: 200 while the schedule grid panel is collapsed, 470
    ''' while it is shown.
    ''' </summary>
    Const MinimizedWidth As Integer = 200
    Const MaximizedWidth As Integer = 470
    Private mvarValveMfgPartNumber As String
    Private mvarActuatorMfgPartNumber As String
    Private mvarConn As Aldenor.Data.SwDbConnection
    Private mvarSelectedRegion As DalvirixRegion
    ''' <summary>
    ''' Height of scConfigureMultiple.Panel1 as measured just before collapsing, added back to the
    ''' form when the panel is shown again.
    ''' </summary>
    Private mvarPanel1Height As Integer

#Region " Properties "

    Property SelectedRegion() As DalvirixRegion
        Get
            Return mvarSelectedRegion
        End Get
        Set(ByVal value As DalvirixRegion)
            mvarSelectedRegion = value

        End Set
    End Property

    Property Conn() As Aldenor.Data.SwDbConnection
        Get
            Return mvarConn
        End Get
        Set(ByVal value As Aldenor.Data.SwDbConnection)
            mvarConn = value
        End Set
    End Property

    Property ActuatorMfgPartNumber() As String
        Get
            Return mvarActuatorMfgPartNumber
        End Get
        Set(ByVal Value As String)
            mvarActuatorMfgPartNumber = Value
        End Set
    End Property
    Property ValveMfgPartNumber() As String
        Get
            Return mvarValveMfgPartNumber
        End Get
        Set(ByVal Value As String)
            mvarValveMfgPartNumber = Value
        End Set
    End Property


    ReadOnly Property SelectedSetupCode() As String
        Get
            If cbxSetups.SelectedIndex >= 0 Then
                Return CType(cbxSetups.SelectedItem, LookUpValue).DefaultDisplayText
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns -1 when nothing is selected; btnSelect_Click accepts only values above zero, so a
    ''' code of 0 is rejected as well.
    ''' </summary>
    ReadOnly Property SelectedSetupCodeValue() As Integer
        Get
            If cbxSetups.SelectedIndex >= 0 Then
                Return CInt(cbxSetups.SelectedValue)
            Else
                Return -1
            End If
        End Get
    End Property

    Property Panel1Height() As Integer
        Get
            Return mvarPanel1Height
        End Get
        Set(ByVal value As Integer)
            mvarPanel1Height = value
        End Set
    End Property

    ReadOnly Property ConfigureMultiple() As Boolean
        Get
            Return chkConfigureMultiple.Checked
        End Get
    End Property

    ''' <summary>
    ''' Collects the bound ScheduleRow of every grid row whose colInclude cell converts to True; an
    ''' unset cell (Nothing) converts to False and is skipped.
    ''' </summary>
    ReadOnly Property SelectedRows() As List(Of ScheduleRow)
        Get
            Dim selectedRowList As New List(Of ScheduleRow)
            For Each row As DataGridViewRow In dgvScheduleRows.Rows
                Dim includeFlag As Boolean = CBool(row.Cells("colInclude").Value)
                If includeFlag Then
                    selectedRowList.Add(CType(row.DataBoundItem, ScheduleRow))
                End If
            Next
            Return selectedRowList

        End Get
    End Property

    Sub Initialize(ByVal strValveMfgPartNumber As String, ByVal strActuatorMfgPartNumber As String, ByVal strSetupCode As String, ByVal connDalvirix As Aldenor.Data.SwDbConnection, ByVal intRegion As DalvirixRegion, ByVal scheduleRows As List(Of ScheduleRow))

        ValveMfgPartNumber = strValveMfgPartNumber
        ActuatorMfgPartNumber = strActuatorMfgPartNumber
        Conn = connDalvirix

        If ValveIsSpecialCase() Then
            LoadInformationSheet()
        End If

        ' Must precede LoadValidListOfAssemblies, which reads cbxSetups.Items as the set of codes
        ' every valid pair has to cover.
        LoadSetupCodes(strSetupCode)
        Aldenor.Windows.Forms.SwDataGridView.FormatForReadOnlyTable(dgvScheduleRows, True, False)
        dgvScheduleRows.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvScheduleRows.MultiSelect = False

        LoadValidListOfAssemblies(scheduleRows)

    End Sub

#End Region

#Region " Methods "

    Private Sub HidePanel1()
        ' Saved before collapsing, because the panel's height is not kept in a usable form once
        ' collapsed.
        Panel1Height = scConfigureMultiple.Panel1.Height
        scConfigureMultiple.Panel1Collapsed = True
        Me.Height -= Panel1Height
        ' F7 valves keep the width set by LoadInformationSheet so the picture stays fully visible.
        If Not ValveIsSpecialCase() Then
            Me.Width = MinimizedWidth
        End If
    End Sub

    Private Sub ShowPanel1()
        scConfigureMultiple.Panel1Collapsed = False
        Me.Height += Panel1Height
        ' Restores the splitter so Panel1 gets back the height it had when it was hidden.
        scConfigureMultiple.SplitterDistance = Panel1Height
        If Not ValveIsSpecialCase() Then
            Me.Width = MaximizedWidth
        End If
    End Sub

    Function ValveIsSpecialCase() As Boolean
        Return ValveMfgPartNumber.StartsWith("F7")
    End Function

    ''' <summary>
    ''' Picks F7_SHP_Setup.gif for part numbers ending in SHP and F7_HS_Setup.gif otherwise, places
    ''' it in Panel2, and grows the form to fit it plus a 20-pixel margin; Image.FromFile throws if
    ''' the file is absent from the Resources folder.
    ''' </summary>
    Sub LoadInformationSheet()
        Dim infoSheetName As String = String.Empty
        If ValveMfgPartNumber.EndsWith("SHP") Then
            infoSheetName = "F7_SHP_Setup.gif"
        Else
            infoSheetName = "F7_HS_Setup.gif"
        End If

        Dim pb As New PictureBox
        Dim img As Image
        img = Image.FromFile((Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash() & "Resources\" & infoSheetName).Replace("\", "/"))
        pb.Image = img
        pb.Width = pb.Image.Width
        pb.Height = pb.Image.Height
        pb.Location = New Point(5, 5)
        Me.scConfigureMultiple.Panel2.Controls.Add(pb)

        Me.Height = Me.Height + (pb.Height + 20)
        Me.Width = pb.Width + 20


    End Sub

    Sub LoadSetupCodes(ByVal strSetupCode As String)
        ' Single quotes are doubled so part numbers can be embedded in the SQL literal.
        Dim strSQL As String = String.Format("SELECT DISTINCT SetupCode FROM ValveAssemblies WHERE ValveMfgPartNumber = '{0}' AND ActuatorMfgPartNumber = '{1}' ORDER BY SetupCode", Replace(ValveMfgPartNumber, "'", "''"), Replace(ActuatorMfgPartNumber, "'", "''"))
        Dim strError As String = String.Empty
        Dim tblAssemblies As DataTable = Conn.ExecuteDataTable(strSQL, "Assemblies", strError)

        Dim arySetupCodes As New List(Of Integer)
        For Each row As DataRow In tblAssemblies.Rows
            ' A SetupCode cell may hold several comma-separated codes; for example, rows "2,5" and
            ' "5,7" yield the distinct list 2, 5, 7.
            For Each strSetupCodeValue As String In SwDataRow.GetStringValue(row, "SetupCode", "", "").Split(","c)
                Dim intSuperSetupCode As Integer = 0
                ' A piece that does not parse leaves 0, so an empty or malformed entry adds the
                ' code 0 to the list.
                Integer.TryParse(strSetupCodeValue, intSuperSetupCode)
                If Not arySetupCodes.Contains(intSuperSetupCode) Then
                    arySetupCodes.Add(intSuperSetupCode)
                End If
            Next
        Next

        Dim ltSetupCodes As LookUpTable = LookUpTableDictionary.FindLookUpTable("AssemblySetupCode")
        ' Narrows the AssemblySetupCode lookup table by the collected codes before it is bound to
        ' the combo.
        ltSetupCodes = ltSetupCodes.FilterByValues(arySetupCodes)
        cbxSetups.DisplayMember = "DisplayText"
        cbxSetups.ValueMember = "Value"
        cbxSetups.DataSource = ltSetupCodes
        ' Clears any automatic selection after binding; if no entry's DisplayText equals
        ' strSetupCode, the combo stays unselected.
        cbxSetups.SelectedIndex = -1
        For Each luv As LookUpValue In cbxSetups.Items
            If luv.DisplayText = strSetupCode Then
                cbxSetups.SelectedItem = luv
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Binds the grid to the schedule rows whose valve and actuator pair supports every setup code
    ''' in the combo, and disables chkConfigureMultiple when none qualify.
    ''' </summary>
    Private Sub LoadValidListOfAssemblies(ByVal scheduleRows As List(Of ScheduleRow))
        Dim listAssemblies As New List(Of String)
        Dim listAssembliesWithSetupCodes As New List(Of ScheduleRow)
        For Each row As ScheduleRow In scheduleRows
            ' Only rows flagged HasSetupCodes take part; each pair is keyed once as
            ' "valve,actuator".
            If row.HasSetupCodes Then
                Dim valveActuatorPair As String = row.ValveMfgPartNumber & "," & row.ActuatorMfgPartNumber
                If Not listAssemblies.Contains(valveActuatorPair) Then
                    listAssemblies.Add(valveActuatorPair)
                End If
            End If
        Next
        If listAssemblies.Count > 0 Then

            Dim strWhereClause As String = GetWhereClauseFromPairs(listAssemblies)
            Dim strSQL As String = "SELECT * FROM ValveAssemblies WHERE " & strWhereClause
            Dim strError As String = String.Empty
            ' This queries DalvirixGlobals.Current.DalvirixConnection, not the Conn passed to
            ' Initialize.
            Dim tblDalvirixAssemblies As DataTable = DalvirixGlobals.Current.DalvirixConnection.ExecuteDataTable(strSQL, strError)
            Dim validAssemblies As New List(Of String)
            If Not tblDalvirixAssemblies Is Nothing Then
                ' Filter assemblies based on the valve and actuator
                ' traversing the setup codes for that set of assemblies
                For Each valveActuatorPair As String In listAssemblies
                    ' Picks, out of the combined query result, the assembly rows for this one
                    ' pair.
                    Dim selectedAssemblyRows() As DataRow = tblDalvirixAssemblies.Select("ValveMfgPartNumber = '" & Replace(valveActuatorPair.Split(","c)(0), "'", "''") & "' AND ActuatorMfgPartNumber = '" & Replace(valveActuatorPair.Split(","c)(1), "'", "''") & "'")
                    ' This list contains a copy of the setup codes that we are searching for
                    Dim lutSetupCodes As New List(Of LookUpValue)
                    For Each luv As LookUpValue In cbxSetups.Items
                        lutSetupCodes.Add(luv)
                    Next
                    ' Each code found in this pair's rows is struck from the copy; the pair is
                    ' valid only if the copy ends empty. Example: with combo codes 2, 5, 7, rows
                    ' "2,5" and "7" clear all three, while a single row "2" leaves 5 and 7 and the
                    ' pair is dropped.
                    For Each row As DataRow In selectedAssemblyRows
                        ' Stops early once every code is matched. If the combo was empty, the copy
                        ' starts empty and every pair counts as valid.
                        If lutSetupCodes.Count = 0 Then
                            Exit For
                        End If
                        Dim strSetupCodes As String = SwDataRow.GetStringValue(row, "SetUpCode", "", "")
                        For Each strSingleSetupCode As String In strSetupCodes.Split(","c)
                            Dim intSetupCode As Integer = SwInteger.Parse(strSingleSetupCode, 0, "")
                            Dim luvToDelete As LookUpValue = Nothing
                            For Each luvSetupCode As LookUpValue In lutSetupCodes
                                If luvSetupCode.Value = intSetupCode Then
                                    luvToDelete = luvSetupCode
                                    Exit For
                                End If
                            Next
                            If Not luvToDelete Is Nothing Then
                                lutSetupCodes.Remove(luvToDelete)
                            End If
                        Next
                    Next
                    ' If the query returned Nothing, this block is skipped, validAssemblies stays
                    ' empty, and no schedule row reaches the grid.
                    If lutSetupCodes.Count = 0 Then
                        validAssemblies.Add(valveActuatorPair)
                    End If
                Next
            End If

            ' Now using the list scheduleRows, traverse that list for any rows whose valve and 
            ' actuator part numbers match the valid pairs
            For Each row As ScheduleRow In scheduleRows
                If row.HasSetupCodes Then
                    Dim valveActuatorPair As String = row.ValveMfgPartNumber & "," & row.ActuatorMfgPartNumber
                    If validAssemblies.Contains(valveActuatorPair) Then
                        listAssembliesWithSetupCodes.Add(row)
                    End If
                End If
            Next
        End If

        ' Use this list to populate the DataGridView
        If listAssembliesWithSetupCodes.Count = 0 Then
            ' Also reached when no schedule row has setup codes; the grid is then left unbound.
            chkConfigureMultiple.Enabled = False
        Else
            dgvScheduleRows.DataSource = listAssembliesWithSetupCodes
        End If
    End Sub

    ''' <summary>
    ''' Joins one parenthesised condition per pair with OR, for example "(ValveMfgPartNumber = 'A'
    ''' AND ActuatorMfgPartNumber = 'B') OR (…'C'…'D')"; an empty list returns an empty string,
    ''' which is why the caller checks for a non-empty list first.
    ''' </summary>
    Private Function GetWhereClauseFromPairs(ByVal listValveActuatorPair As List(Of String)) As String
        Dim strWhereClause As String = String.Empty
        For Each valveActuatorPair As String In listValveActuatorPair
            If Not strWhereClause = String.Empty Then
                strWhereClause = strWhereClause & " OR "
            End If
            strWhereClause = strWhereClause & "(ValveMfgPartNumber = '" & Replace(valveActuatorPair.Split(","c)(0), "'", "''") & "' AND ActuatorMfgPartNumber = '" & Replace(valveActuatorPair.Split(","c)(1), "'", "''") & "')"
        Next
        Return strWhereClause

    End Function

#End Region

#Region " Event Handlers "

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' Requires a positive code value; otherwise a message is shown and the dialog stays open.
        If SelectedSetupCodeValue > 0 Then
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            DalvirixMessageBox.ShowMessage("Please Select a Set Up.")
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires only on a real change, so Show and Hide alternate, starting from the
    ''' collapsed state set in Load.
    ''' </summary>
    Private Sub chkConfigureMultiple_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConfigureMultiple.CheckedChanged
        If chkConfigureMultiple.Checked Then
            ShowPanel1()
        Else
            HidePanel1()
        End If
    End Sub


    Private Sub frmSetupCode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts with the grid panel collapsed, storing its designed height for the first
        ' ShowPanel1.
        HidePanel1()


    End Sub

#End Region

End Class
