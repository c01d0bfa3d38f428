''' <summary>
''' Lets the user pick and order the custom columns of a schedule, with one tab per column group.
''' Initialize must run first: it stores the schedule and fills each tab's checked list box with
''' that group's header objects. The user can then check items, select or deselect all, and move
''' items up and down. OK writes each list's order and check states back into the schedule's lists
''' and then calls SaveCustomColumns; Cancel writes nothing back. Controls on each tab are found at
''' run time by type and by name, and the click handler and tab switching share the
''' previous-selection fields.
''' </summary>
Public Class frmCustomScheduleAttributes

#Region "Private Variables"
    Private mvarSchedule As ScheduleDataManager
    ''' <summary>
    ''' Index of the last selected row seen by lbx_MouseClick or a tab switch; -1 means no row was
    ''' selected.
    ''' </summary>
    Private mvarPreviousSelectedIndex As Integer = -1
    ''' <summary>
    ''' True when the latest click moved the selection to a different row than the one before it.
    ''' </summary>
    Private mvarSelectedIndexChanged As Boolean = False
    ''' <summary>
    ''' Arrow images loaded for the up and down buttons, kept here so they can be disposed with the
    ''' form.
    ''' </summary>
    Private mvarButtonImages As New System.Collections.Generic.List(Of Image)
#End Region

#Region "Public Properties"
    Public Property Schedule() As ScheduleDataManager
        Get
            Return mvarSchedule
        End Get
        Set(ByVal value As ScheduleDataManager)
            mvarSchedule = value
        End Set
    End Property

#End Region

#Region "Public Methods"
    Public Sub Initialize(ByVal schedule As ScheduleDataManager, ByVal strSelectedTab As String)
        ' Set first, because the InitializeTabPage calls below read the header lists from
        ' Schedule.
        Me.Schedule = schedule

        ' Load Text Translations for this form
        DalvirixTextTranslations.LoadTextTranslationsForControl(Me, "")

        ' Make the selected tab active
        If tcCustomAttributes.TabPages.ContainsKey(strSelectedTab) Then
            tcCustomAttributes.SelectedTab = tcCustomAttributes.TabPages(strSelectedTab)
        End If

        ' Add event handlers
        AddHandler btnSelectAll.Click, AddressOf btnSelectDeselect_Click
        AddHandler btnDeselectAll.Click, AddressOf btnSelectDeselect_Click

        ' Initialize check box lists for each tab
        InitializeTabPage(tpWater, Schedule.CustomWaterColumns)
        InitializeTabPage(tpSteam, Schedule.CustomSteamColumns)
        InitializeTabPage(tpPressureIndependent, Schedule.CustomPressureIndependentColumns)
        InitializeTabPage(tpDamperActuator, Schedule.CustomDamperActuatorColumns)
        InitializeTabPage(tpRetrofit, Schedule.CustomRetrofitColumns)

        ' Called after the lists are filled, so the up and down buttons match the selection in the
        ' tab that starts active.
        EnableButtons(tcCustomAttributes.SelectedTab)

    End Sub
#End Region

#Region "Private Methods"
    Private Sub InitializeTabPage(ByVal tp As TabPage, ByVal listCustomHeaders As ScheduleColumnHeaderList)
        Dim chkList As CheckedListBox = GetListBoxFromTabPage(tp)
        Dim btnUp As Button = GetUpButtonFromTabPage(tp)
        If btnUp IsNot Nothing Then
            'UP BUTTON SETUP
            AddHandler btnUp.Click, AddressOf btnUp_Click

            ' Loaded from the Resources folder under the application path, with backslashes turned
            ' into forward slashes.
            Dim imageUp As Image = System.Drawing.Bitmap.FromFile((Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\UpArrow.gif").Replace("\", "/"))
            btnUp.Text = String.Empty
            btnUp.Image = imageUp
            mvarButtonImages.Add(imageUp)
        End If
        'DOWN BUTTON SETUP
        Dim btnDown As Button = GetDownButtonFromTabPage(tp)
        If btnDown IsNot Nothing Then
            AddHandler btnDown.Click, AddressOf btnDown_Click

            Dim imgDown As Image = System.Drawing.Bitmap.FromFile((Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\DownArrow.gif").Replace("\", "/"))
            btnDown.Text = String.Empty
            btnDown.Image = imgDown
            mvarButtonImages.Add(imgDown)
        End If

        'LISTBOX SETUP
        AddHandler chkList.MouseClick, AddressOf lbx_MouseClick
        AddHandler chkList.SelectedIndexChanged, AddressOf lbx_SelectedIndexChanged
        ' Clicking does not check items by itself here; lbx_MouseClick decides when an item's
        ' check is toggled.
        chkList.CheckOnClick = False

        For Each chkHeader As ScheduleColumnHeader In listCustomHeaders
            ' The header objects themselves become the list items, which lets SaveCustomColumnList
            ' write to them directly.
            chkList.Items.Add(chkHeader, chkHeader.Checked)
        Next
    End Sub
    Private Sub SaveCustomColumnList(ByVal chkList As CheckedListBox, ByVal listCustomHeaders As ScheduleColumnHeaderList)
        ' Rebuilds the list in the list box's current order, so moving items up or down changes
        ' the saved column order. Each header's Checked flag is set from whether it is checked in
        ' the box.
        listCustomHeaders.Clear()
        For Each scheduleHeader As ScheduleColumnHeader In chkList.Items
            listCustomHeaders.Add(scheduleHeader)
            scheduleHeader.Checked = chkList.CheckedItems.Contains(scheduleHeader)
        Next
    End Sub
    Private Sub btnSelectDeselect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'DETERMINE WHETHER CHECKING OR UNCHECKING BASED ON WHICH BUTTON WAS CLICKED
        Dim btn As Button = CType(sender, Button)
        ' Only the button named btnSelectAll checks items; any other sender, such as
        ' btnDeselectAll, unchecks them.
        Dim boolChecked As Boolean = btn.Name.Equals("btnSelectAll")

        ' Acts only on the tab that is active now; the lists on other tabs keep their checks.
        SetChecked(Me.tcCustomAttributes.SelectedTab, boolChecked)
    End Sub
    Private Sub SetChecked(ByVal tp As TabPage, ByVal boolChecked As Boolean)
        For Each ctrl As Control In tp.Controls
            If TypeOf ctrl Is CheckedListBox Then
                Dim cb As CheckedListBox = CType(ctrl, CheckedListBox)
                For i As Integer = 0 To cb.Items.Count - 1
                    cb.SetItemChecked(i, boolChecked)
                Next i
            End If
        Next
    End Sub



    ''' <summary>
    ''' Runs when the form is disposed and releases the arrow images loaded in InitializeTabPage.
    ''' </summary>
    Private Sub frmCustomScheduleAttributes_DisposeImages(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        For Each img As Image In mvarButtonImages
            img.Dispose()
        Next
        mvarButtonImages.Clear()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        'Save off to correct list in schedule object            
        Me.SaveCustomColumnList(Me.chkListWater, Schedule.CustomWaterColumns)
        Me.SaveCustomColumnList(Me.chkListSteam, Schedule.CustomSteamColumns)
        Me.SaveCustomColumnList(Me.chkListPressureIndependent, Schedule.CustomPressureIndependentColumns)
        Me.SaveCustomColumnList(Me.chkListDamperActuator, Schedule.CustomDamperActuatorColumns)
        Me.SaveCustomColumnList(Me.chkListRetrofit, Schedule.CustomRetrofitColumns)

        ' Called only after all five lists have been rewritten from their list boxes.
        Schedule.SaveCustomColumns()

        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub lbx_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        '   CHECK 
        Dim chkListBox As CheckedListBox = CType(sender, CheckedListBox)
        If chkListBox.SelectedIndices.Count = 0 Then Exit Sub

        ' Compares the new selection with the one from the previous click or tab switch before
        ' recording it.
        mvarSelectedIndexChanged = Not mvarPreviousSelectedIndex = chkListBox.SelectedIndices(0)
        mvarPreviousSelectedIndex = chkListBox.SelectedIndices(0)

        ' The toggle happens only when the click's X lies strictly between 0 and 14 pixels and the
        ' click moved the selection to a different row. Repeat clicks on the same row are left to
        ' the control.
        If e.Location.X > 0 AndAlso e.Location.X < 14 Then
            ' Maps the click's Y position to a row, assuming 15-pixel rows counted from the first
            ' visible row. For example, e.Y = 47 gives 47 / 15 = 3.13, floored to 3, the fourth visible row.
            Dim itemIndex As Integer = Math.Floor(e.Y / 15) + chkListBox.TopIndex
            ' A row index past the last item, from a click below the list, is ignored.
            If mvarSelectedIndexChanged AndAlso itemIndex < chkListBox.Items.Count Then
                Dim blnItemIsChecked As Boolean = chkListBox.CheckedIndices.Contains(itemIndex)
                chkListBox.SetItemChecked(itemIndex, Not chkListBox.CheckedIndices.Contains(itemIndex))
            End If
        End If
    End Sub
    Private Sub lbx_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EnableButtons(tcCustomAttributes.SelectedTab)

    End Sub
    Private Sub EnableButtons(ByVal tp As TabPage)

        Dim chkListBox As CheckedListBox = GetListBoxFromTabPage(tp)
        If chkListBox Is Nothing Then
            Exit Sub
        End If

        Dim btnUp As Button = GetUpButtonFromTabPage(tp)
        If btnUp Is Nothing Then
            Exit Sub
        End If
        Dim btnDown As Button = GetDownButtonFromTabPage(tp)
        If btnDown Is Nothing Then
            Exit Sub
        End If

        ' Example: with 5 items and row 4 selected, Up is enabled (4 > 0) and Down is disabled (4
        ' < 4 is false). With nothing selected, both are disabled.
        Dim selectedIndex As Integer = If(chkListBox.SelectedIndices.Count = 0, -1, chkListBox.SelectedIndices(0))
        btnUp.Enabled = (selectedIndex > 0)
        btnDown.Enabled = (selectedIndex > -1 AndAlso selectedIndex < chkListBox.Items.Count - 1)

    End Sub
    Private Sub tcCustomAttributes_Selected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles tcCustomAttributes.Selected
        Dim tp As TabPage = e.TabPage
        ' Brings the previous-selection field in line with the newly shown tab's list, so the
        ' first click there is compared with that list's own selection.
        Dim chkListBox As CheckedListBox = GetListBoxFromTabPage(e.TabPage)
        If chkListBox.SelectedIndices.Count = 0 Then
            mvarPreviousSelectedIndex = -1
        Else
            mvarPreviousSelectedIndex = chkListBox.SelectedIndices(0)
        End If
        EnableButtons(tp)

    End Sub
    Private Function GetUpButtonFromTabPage(ByVal tp As TabPage) As Button
        Return GetButtonByNameFromTabPage(tp, "Up")
    End Function
    Private Function GetDownButtonFromTabPage(ByVal tp As TabPage) As Button
        Return GetButtonByNameFromTabPage(tp, "Down")
    End Function
    Private Function GetButtonByNameFromTabPage(ByVal tp As TabPage, ByVal strName As String) As Button

        For Each ctrl As Control In tp.Controls
            If TypeOf ctrl Is Button Then
                Dim btn As Button = CType(ctrl, Button)
                ' Matches any part of the button's name. The first button in the tab's Controls
                ' order that matches wins; Nothing is returned if none matches.
                If btn.Name.Contains(strName) Then
                    Return btn
                End If
            End If
        Next
        Return Nothing

    End Function
    ''' <summary>
    ''' Returns the first CheckedListBox on the tab, or Nothing if the tab has none.
    ''' </summary>
    Private Function GetListBoxFromTabPage(ByVal tp As TabPage) As CheckedListBox
        For Each ctrl As Control In tp.Controls
            If TypeOf ctrl Is CheckedListBox Then
                Return CType(ctrl, CheckedListBox)
            End If
        Next
        Return Nothing
    End Function
#End Region

#Region "Move list box items"
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MoveSelectedItem(-1)
    End Sub
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MoveSelectedItem(1)
    End Sub
    ''' <summary>
    ''' intDirection is -1 to move up and 1 to move down. The target index must stay in range, and
    ''' EnableButtons keeps Up disabled on the first row and Down disabled on the last.
    ''' </summary>
    Private Sub MoveSelectedItem(ByVal intDirection As Integer)
        ' GET ACTIVE TAB LIST BOX
        Dim lbx As CheckedListBox = GetListBoxFromTabPage(Me.tcCustomAttributes.SelectedTab)
        Dim selectedIndex As Integer = If(lbx.SelectedIndices.Count = 0, -1, lbx.SelectedIndices(0))
        If selectedIndex < 0 Then Exit Sub

        Dim itm As Object = lbx.Items.Item(selectedIndex)
        ' Saved before removal because removing the item loses its check state.
        Dim blnItemChecked As Boolean = lbx.CheckedIndices.Contains(selectedIndex)

        lbx.Items.RemoveAt(selectedIndex)
        ' Example: moving row 2 up removes it at 2, inserts it at 1, then restores its check and
        ' selects row 1.
        lbx.Items.Insert(selectedIndex + intDirection, itm)
        lbx.SetItemChecked(selectedIndex + intDirection, blnItemChecked)
        lbx.SetSelected(selectedIndex + intDirection, True)

    End Sub
#End Region

End Class
