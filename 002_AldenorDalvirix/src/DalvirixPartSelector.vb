' Builds the shared base for Dalvirix part-selection user controls. Initialize stores the schedule
' manager and valve sizer form, then loads translated control labels. The helpers fill combo boxes
' from lookup tables and narrow them to the values found in a data table's column, keeping or
' auto-picking a selection. InitializePreselectionCategories lays out one check box or radio
' button per lookup value, each with an optional picture. Derived controls override the selection
' type and the schedule-row editing and filter-clearing hooks, which do nothing here.
Imports Aldenor.IO.SwFile
Imports Aldenor.Types
Imports Aldenor.Types.SwString
Imports Aldenor.Types.SwInteger
Imports Aldenor.Types.SwDecimal
Imports Aldenor.Data
Imports Aldenor.Data.SwDatabase
Imports Aldenor.Dalvirix.Data
Imports System.Collections.Generic

Public Class DalvirixPartSelector : Inherits UserControl

    Private mvarScheduleManager As uctDalvirixSchedule
    Private mvarValveSizer As frmValveSizer

    ''' <summary>
    ''' The base reports Unknown, so any control that must be told apart by selection type has to
    ''' override this.
    ''' </summary>
    Public Overridable ReadOnly Property PartSelectionType() As DalvirixPartSelectionType
        Get
            Return DalvirixPartSelectionType.Unknown
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ScheduleManager() As uctDalvirixSchedule
        Get
            Return mvarScheduleManager
        End Get
        Set(ByVal value As uctDalvirixSchedule)
            mvarScheduleManager = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property ValveSizer() As frmValveSizer
        Get
            Return mvarValveSizer
        End Get
        Set(ByVal value As frmValveSizer)
            mvarValveSizer = value
        End Set
    End Property

    ''' <summary>
    ''' The references are stored before the labels are translated, so they are already set when
    ''' translation runs.
    ''' </summary>
    Public Overridable Sub Initialize(ByVal valveSizerForm As frmValveSizer, ByVal scheduleManager As uctDalvirixSchedule)
        Me.ScheduleManager = scheduleManager
        Me.ValveSizer = valveSizerForm
        ' Initialize the conrol labels
        DalvirixTextTranslations.LoadTextTranslationsForControl(Me, "")
    End Sub

    Public Sub InitializePreselectionCategories(ByVal grpPreselection As GroupBox, ByVal strImagePath As String, ByVal ltValues As LookUpTable, ByVal chk_Checked As EventHandler)
        ' Clearing first lets this be called again without stacking a second layout panel into the
        ' group.
        grpPreselection.Controls.Clear()

        ' Total column width = 170 + 35 + 208

        strImagePath = FileSpecWithTrailingSlash(strImagePath)

        Dim intIndex, intColumnCount As Integer
        Dim tlpPreselection As New TableLayoutPanel
        With tlpPreselection
            .RowCount = 1
            ' Each lookup value takes two columns: the button goes in even column intIndex*2 and
            ' its picture in odd column intIndex*2+1. For example, three values give six columns.
            .ColumnCount = ltValues.Count * 2
            .Location = New Point(20, 17)
            .AutoSize = True
            .Height = 45
            .Margin = New Padding(0)
            .Padding = New Padding(0)
            ' Add one button per lookup value, with its image where one is available.
            intColumnCount = 20
            intIndex = 0
            For Each enumLookupValue As LookUpValue In ltValues
                ' Only this group gets radio buttons, so its choices are mutually exclusive within
                ' the panel; every other group gets independent check boxes. Both kinds share the
                ' "optBodyStyle" name prefix and the caller's handler.
                If grpPreselection.Name = "grpDamperActuatorRetrofitTypes" Then
                    Dim optBodyStyle As New RadioButton
                    With optBodyStyle
                        .Name = "optBodyStyle" & enumLookupValue.Value
                        .AutoSize = True
                        .Text = enumLookupValue.DisplayText
                        .TextAlign = ContentAlignment.MiddleCenter
                        .CheckAlign = ContentAlignment.BottomCenter
                        .Padding = New Padding(0)
                        .Margin = New Padding(0)
                        AddHandler .CheckedChanged, chk_Checked
                    End With
                    .Controls.Add(optBodyStyle, intIndex * 2, 0)
                Else
                    Dim chkBodyStyle As New CheckBox
                    With chkBodyStyle
                        .Name = "optBodyStyle" & enumLookupValue.Value
                        .AutoSize = True
                        .Text = enumLookupValue.DisplayText
                        .TextAlign = ContentAlignment.MiddleCenter
                        .CheckAlign = ContentAlignment.BottomCenter
                        .Padding = New Padding(0)
                        .Margin = New Padding(0)
                        AddHandler .CheckedChanged, chk_Checked
                    End With
                    .Controls.Add(chkBodyStyle, intIndex * 2, 0)
                End If

                Dim picPicture As New PictureBox
                ' The image file is found by DefaultDisplayText rather than DisplayText, so the
                ' file name does not depend on the text shown on the button. Values with no
                ' matching .png simply leave their picture column empty.
                Dim strFileSpec As String = String.Concat(strImagePath, enumLookupValue.DefaultDisplayText, ".png")
                If FileExists(strFileSpec) Then
                    picPicture.Image = Image.FromFile(strFileSpec.Replace("\", "/"))
                    picPicture.Location = New Point(0, 0)
                    picPicture.Height = picPicture.Image.Height
                    ' The extra 35 pixels of width act as spacing before the next button.
                    picPicture.Width = picPicture.Image.Width + 35
                    picPicture.Padding = New Padding(0)
                    picPicture.Margin = New Padding(0)
                    .Controls.Add(picPicture, intIndex * 2 + 1, 0)
                End If
                intIndex += 1
            Next

            With New RowStyle
                .SizeType = SizeType.Absolute
                .Height = 45.0F
            End With

            grpPreselection.Controls.Add(tlpPreselection)

        End With
    End Sub

    Protected Sub LoadDropDownFromLookUpTable(ByVal cbx As ComboBox, ByVal lt As LookUpTable)

        ' This inserts a blank entry with value -1 at index 0 of the table passed in. That is why
        ' callers treat SelectedIndex 0 as "nothing chosen". SelectedIndex -1 then starts the box
        ' empty.
        lt.Insert(0, New LookUpValue(-1, ""))
        cbx.DisplayMember = "DisplayText"
        cbx.ValueMember = "Value"
        cbx.DataSource = lt
        cbx.SelectedIndex = -1

    End Sub

    Protected Function ParseTextBox(ByVal txt As TextBox) As Double
        Dim dblTextBoxFloatValue As Double
        ' If the text does not parse, TryParse leaves the value at 0, so blank or invalid input
        ' reads as 0.
        Double.TryParse(txt.Text, dblTextBoxFloatValue)
        Return dblTextBoxFloatValue
    End Function

    Protected Sub FilterDropDowns(ByVal cbx As ComboBox, ByVal strColumName As String, ByVal dt As System.Data.DataTable, ByVal strEnumerationName As String, Optional ByVal listAutoSelectedComboBoxes As List(Of String) = Nothing)

        Dim lutFilteredLookupTable As LookUpTable
        Dim ltvPreviouslySelectedItem As LookUpValue = Nothing

        ' A previous choice is remembered only when a tracking list is given and this box is not
        ' in it, meaning its value was not auto-selected here earlier. Index 0 is the blank entry
        ' and is never remembered.
        If cbx.SelectedIndex > 0 AndAlso Not (listAutoSelectedComboBoxes Is Nothing OrElse listAutoSelectedComboBoxes.Contains(cbx.Name)) Then
            ltvPreviouslySelectedItem = CType(cbx.SelectedItem, LookUpValue)
        End If

        Dim arrKeyColumnValues(), strKeyColumnValue As String
        Dim intKeyValue As Integer
        Dim lstFilteredColumnValues As New List(Of Integer)
        For Each dr As System.Data.DataRow In dt.Rows
            If dt.Columns.Item(strColumName).DataType.Equals(GetType(String)) Then
                strKeyColumnValue = SwDataRow.GetStringValue(dr, strColumName, "", "")
                ' String columns hold pipe-delimited lists. For example, "|3||7|" becomes "|3,7|"
                ' and then "3,7", giving keys 3 and 7. Pieces that do not parse come back as -1
                ' and are skipped.
                strKeyColumnValue = strKeyColumnValue.Replace("||", ",").Replace("|", "")
                arrKeyColumnValues = strKeyColumnValue.Split(","c)
                For Each strKeyColumnValue In arrKeyColumnValues
                    intKeyValue = SwInteger.Parse(strKeyColumnValue, -1, "")
                    If intKeyValue = -1 Then
                        ' ignore this value because we couldn't convert it to a integer.
                    ElseIf Not lstFilteredColumnValues.Contains(intKeyValue) Then
                        lstFilteredColumnValues.Add(intKeyValue)
                    End If
                Next
            ElseIf dt.Columns.Item(strColumName).DataType.Equals(GetType(Boolean)) Then
                intKeyValue = If(SwDataRow.GetBooleanValue(dr, strColumName), 1, 0)
                If Not lstFilteredColumnValues.Contains(intKeyValue) Then
                    lstFilteredColumnValues.Add(intKeyValue)
                End If
            Else
                ' Other columns are read as integers with 0 as the default, and the sign is
                ' dropped, so -4 filters the same as 4.
                intKeyValue = System.Math.Abs(SwDataRow.GetIntegerValue(dr, strColumName, 0, 0))
                If Not lstFilteredColumnValues.Contains(intKeyValue) Then
                    lstFilteredColumnValues.Add(intKeyValue)
                End If
            End If
        Next

        Dim ltAllValues As LookUpTable = LookUpTableDictionary.FindLookUpTable(strEnumerationName)
        ' When no lookup table has this name, the combo box is left exactly as it was.
        If ltAllValues Is Nothing Then
            Return
        End If
        lutFilteredLookupTable = ltAllValues.FilterByValues(lstFilteredColumnValues)

        Try
            LoadDropDownFromLookUpTable(cbx, lutFilteredLookupTable)
        Catch ex As Exception
        End Try

        ' The earlier choice is restored only if its value is still among the keys found in the
        ' table rows.
        Dim bolSelectedItemInList As Boolean = ltvPreviouslySelectedItem IsNot Nothing AndAlso lstFilteredColumnValues.Contains(ltvPreviouslySelectedItem.Value)

        If bolSelectedItemInList Then
            cbx.SelectedValue = ltvPreviouslySelectedItem.Value
        ElseIf cbx.Items.Count = 2 And lstFilteredColumnValues.Count = 1 Then
            cbx.SelectedIndex = 1
            If Not (listAutoSelectedComboBoxes Is Nothing OrElse listAutoSelectedComboBoxes.Contains(cbx.Name)) Then
                listAutoSelectedComboBoxes.Add(cbx.Name)
            End If
        End If

    End Sub

    ''' <summary>
    ''' These editing and filter hooks are empty here; a derived control overrides them when it
    ''' needs the behaviour.
    ''' </summary>
    Public Overridable Sub EditScheduleRow(ByVal sRow As ScheduleRow)
    End Sub

    Public Overridable Sub CancelEditScheduleRow()
    End Sub

    Public Overridable Sub ClearFormFilters()
    End Sub

End Class
