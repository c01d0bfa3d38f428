' Builds and reads a compact property code for a part: a two-character category ID followed by one
' character per property value. The code is edited through a category combobox and up to twenty
' label-and-combobox pairs created at run time. Initialize must run first. It creates the controls
' once, loads categories, properties and property values from the part properties database into
' the category list and two DataViews, marks the control initialized, and then turns any supplied
' code into selections. Changing the category filters the DataViews so that only the slots that
' category uses are shown, named and filled. The code, the category name and an RTF summary are
' all read back from the current selections.
Imports System.Text
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Windows.Forms

Public Class uctDsSystemProperties
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised after the category handler has rebuilt the property slots, including when Initialize
    ''' calls that handler directly.
    ''' </summary>
    Public Event CategoryChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raised from this control, not from the inner combobox, whenever any property combobox
    ''' changes its selected index.
    ''' </summary>
    Public Event PropertyValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Layout constants in pixels, used only by CreatePropertyListBoxes.
    ''' </summary>
    Private Const LABELWIDTH = 110
    Private Const COMBOWIDTH = 145
    Private Const CONTROLHEIGHT = 21
    Private Const XOFFSET = 2
    Private Const YOFFSET = 16
    Private Const ROWSPACING = 4
    ''' <summary>
    ''' Evaluates to 263 and is the horizontal step between the two columns of slots.
    ''' </summary>
    Private Const COLWIDTH = 293 - 30
    Private Const COLSPACING = 8

    ''' <summary>
    ''' Supplies the database file name that LoadFromDatabase opens.
    ''' </summary>
    Private mvarDsGlobals As DsGlobals
    Dim mvarPropertyCodeString As String
    ''' <summary>
    ''' Stays False until the first database load succeeds. The category handler does nothing while
    ''' it is False.
    ''' </summary>
    Private mvarInitialized As Boolean

    ' 2005-06-10 Change property limit from 5 to 10
    Private mvarLabels(CONTROLHEIGHT - 1) As Label
    ''' <summary>
    ''' Sized from CONTROLHEIGHT - 1, so each array has indices 0 to 20. Only slots 1 to 20 are
    ''' filled, and index 0 is never used.
    ''' </summary>
    Private mvarComboBoxes(CONTROLHEIGHT - 1) As ComboBox
    ''' <summary>
    ''' True for slots 1 to N, where N is the property count of the selected category. Because
    ''' active slots run unbroken from 1, the loops that build the code or the summary can stop at
    ''' the first inactive slot.
    ''' </summary>
    Private mvarPropertyIsActive(CONTROLHEIGHT - 1) As Boolean

    ''' <summary>
    ''' Both views hold whole tables loaded once, and RowFilter is reassigned on every category
    ''' change rather than the tables being queried again.
    ''' </summary>
    Private mvarPropertyDataView As DataView
    Private mvarPropertyValueDataView As DataView

    ''' <summary>
    ''' Holds the combobox created most recently, and the change handler is attached through it.
    ''' Because it is reassigned on each pass, every combobox gets the handler.
    ''' </summary>
    Private mcbx As ComboBox

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    Public Property DsGlobals() As DsGlobals
        Get
            Return mvarDsGlobals
        End Get
        Set(ByVal Value As DsGlobals)
            mvarDsGlobals = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter rebuilds the code from the current selections, so it does not return the string
    ''' that was last set.
    ''' </summary>
    Public Property PropertyCodeString() As String
        Get
            Return Me.GetPropertyCodeString()
        End Get
        Set(ByVal Value As String)
            mvarPropertyCodeString = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first two characters of the rebuilt code, or an empty string when no category
    ''' with a nonzero ID is selected.
    ''' </summary>
    Public ReadOnly Property CategoryCode() As String
        Get
            Return SwString.StrLeft(PropertyCodeString, 2)
        End Get
    End Property

    Public Property Initialized() As Boolean
        Get
            Return mvarInitialized
        End Get
        Set(ByVal Value As Boolean)
            mvarInitialized = Value
        End Set
    End Property

    Private Property PropertyIsActive(ByVal intPropertyNumber As Integer) As Boolean
        Get
            Return mvarPropertyIsActive(intPropertyNumber)
        End Get
        Set(ByVal Value As Boolean)
            mvarPropertyIsActive(intPropertyNumber) = Value
        End Set
    End Property

    Private Property Labels(ByVal intPropertyNumber As Integer) As Label
        Get
            Return mvarLabels(intPropertyNumber)
        End Get
        Set(ByVal Value As Label)
            mvarLabels(intPropertyNumber) = Value
        End Set
    End Property
    Private Property ComboBoxes(ByVal intPropertyNumber As Integer) As ComboBox
        Get
            Return mvarComboBoxes(intPropertyNumber)
        End Get
        Set(ByVal Value As ComboBox)
            mvarComboBoxes(intPropertyNumber) = Value
        End Set
    End Property
    Private Property PropertyDataView() As DataView
        Get
            Return mvarPropertyDataView
        End Get
        Set(ByVal Value As DataView)
            mvarPropertyDataView = Value
        End Set
    End Property
    Private Property PropertyValueDataView() As DataView
        Get
            Return mvarPropertyValueDataView
        End Get
        Set(ByVal Value As DataView)
            mvarPropertyValueDataView = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string on success, or the database error message. If the load fails,
    ''' Initialized stays False, so a later call tries the load again.
    ''' </summary>
    Public Function Initialize(ByVal objDsGlobals As DsGlobals, ByVal strPropertyCodeString As String) As String

        Dim strRetMsg As String = String.Empty
        Dim blnReset As Boolean

        Me.DsGlobals = objDsGlobals
        Me.PropertyCodeString = strPropertyCodeString

        If Not Initialized Then

            ' Load the interface property list boxes
            If mvarLabels(1) Is Nothing Then CreatePropertyListBoxes()

            ' Load system property categories and property names from MS Access database into private DataView
            ' - and create the combobox drop down for the system property categories.
            strRetMsg = LoadFromDatabase()
            ' Leaving here skips both decoding and reset, so the control keeps whatever state it
            ' had.
            If strRetMsg <> "" Then
                GoTo ExitFunction
            End If

            ' This must be set before the handler is called below, because the handler exits at
            ' once while the control is uninitialized.
            Initialized = True ' 2005-06-10 Move up to prevent recursion

        End If

        If strPropertyCodeString <> "" Then

            Dim strCategoryID As String = SwString.StrLeft(strPropertyCodeString, 2) ' tblSystemLibraryCategories.CategoryID
            ' Val gives 0 for "00" or for a non-numeric prefix, and such codes clear the form
            ' instead.
            If Val(strCategoryID) > 0 Then

                ' Set category
                If SwComboBox.SetValueText(Me.cbxCategory, strCategoryID, False, "") Then
                    ' Called directly so that the slots for the new category are built and filled
                    ' before the values are selected below.
                    cbxCategory_SelectedIndexChanged(Nothing, Nothing)

                    ' Populate the properties boxes from the property code string
                    Dim intPropertyNumber As Integer
                    ' Character n+2 holds property n. For "03BA", the loop runs 1 to 2 and selects
                    ' "B" in slot 1 and "A" in slot 2.
                    For intPropertyNumber = 1 To strPropertyCodeString.Length - 2
                        Dim strPropertyValue As String = Mid(strPropertyCodeString, intPropertyNumber + 2, 1)
                        SwComboBox.SetValueText(Me.ComboBoxes(intPropertyNumber), strPropertyValue, False, "")
                    Next

                End If

            Else
                ' Reset
                blnReset = True
            End If

        Else
            ' Reset
            blnReset = True
        End If

        ' Selecting index -1 and running the handler sets the property count to 0, which hides
        ' every slot.
        If blnReset Then
            ' Clear all properties
            cbxCategory.SelectedIndex = -1
            cbxCategory_SelectedIndexChanged(Nothing, Nothing)
        End If

ExitFunction:
        Return strRetMsg

    End Function

    ''' <summary>
    ''' Creates 20 pairs in 10 rows and 2 columns, numbered across rows. For example, row 1, column
    ''' 1 gives property 1*2+1+1 = 4. Property 1 has its label at (10,16) and its combobox at x =
    ''' 10+110+8 = 128. Property 2 starts at x = 2+263+8 = 273, and row 9 sits at y = 9*25+16 = 241.
    ''' </summary>
    Private Sub CreatePropertyListBoxes()
        ' Create property combobox for specified property

        Dim intRow As Integer
        For intRow = 0 To 9

            Dim intY As Integer = intRow * (CONTROLHEIGHT + ROWSPACING) + YOFFSET

            Dim intProperty As Integer  ' Allows properties to be numbered in rows. e.g. 2 cols would give 1-2 on first row, 3-4 on 2nd row
            Dim intCol As Integer
            For intCol = 0 To 1
                Dim intX As Integer = XOFFSET + COLWIDTH * intCol + COLSPACING

                intProperty = intRow * 2 + intCol + 1

                ' Create label
                Dim lbl As New Label()
                lbl.Text = "Property " & intProperty & ":"
                lbl.TextAlign = ContentAlignment.MiddleRight
                lbl.Size = New Size(LABELWIDTH, CONTROLHEIGHT)
                lbl.Location = New Point(intX, intY)
                lbl.Visible = False
                grpProperties.Controls.Add(lbl)
                mvarLabels(intProperty) = lbl
                intX += LABELWIDTH + COLSPACING

                ' Create combobox
                Dim cbx As New ComboBox()
                cbx.Size = New Size(COMBOWIDTH, CONTROLHEIGHT)
                cbx.Location = New Point(intX, intY)
                cbx.Visible = False
                ' DropDownList limits input to the loaded items, so every selection is an
                ' SwListBoxItem carrying a one-character value.
                cbx.DropDownStyle = ComboBoxStyle.DropDownList
                grpProperties.Controls.Add(cbx)
                mvarComboBoxes(intProperty) = cbx
                mcbx = cbx
                AddHandler mcbx.SelectedIndexChanged, AddressOf OnPropertyValueChanged

            Next

        Next

    End Sub

    ''' <summary>
    ''' Every failure jumps to the exit label, so the connection is closed on all paths. The error
    ''' message filled in by the failing call is returned unchanged.
    ''' </summary>
    Private Function LoadFromDatabase() As String
        Dim strRetMsg As String = String.Empty

        ' Load system property categories and property names from MS Access database into private DataView
        ' - and create the combobox drop down for the system property categories.

        Dim dbConn As New SwDbConnection(DsGlobals.GetPartPropsDbFileName())
        Dim dbComm As SwDbCommand
        dbComm = dbConn.Open(strRetMsg)
        If dbComm Is Nothing Then
            GoTo ExitFunction
        End If

        Dim strSql As String

        ' System Categories
        strSql = "SELECT * FROM tblSystemLibraryCategories ORDER BY CategoryDisplayOrder"
        Dim dtableCategories As DataTable = dbComm.ExecuteDataTable(strSql, "Categories", strRetMsg)
        If dtableCategories Is Nothing Then
            GoTo ExitFunction
        End If

        ' Each item shows CategoryName and carries CategoryID as its value text. Initialize
        ' matches that value text against the code prefix, and GetCategoryName does the same.
        cbxCategory.Items.Clear()
        Dim drow As DataRow
        For Each drow In dtableCategories.Rows
            ' Add system property category to combobox for categories
            cbxCategory.Items.Add(New SwListBoxItem(SwDataRow.GetStringValue(drow, "CategoryName", "", ""), _
                    SwDataRow.GetStringValue(drow, "CategoryID", "", "")))
        Next

        ' System Properties
        strSql = "SELECT * FROM tblSystemLibraryProperties ORDER BY PropertyDisplayOrder"
        Dim dtableProperties As DataTable = dbComm.ExecuteDataTable(strSql, "Properties", strRetMsg)
        If dtableProperties Is Nothing Then
            GoTo ExitFunction
        End If
        mvarPropertyDataView = New DataView(dtableProperties) ' Save result set for filtering

        ' System Property Values
        strSql = "SELECT * FROM tblSystemLibraryPropertyValues ORDER BY PropertyValueDisplayOrder"
        Dim dtableProperties2 As DataTable = dbComm.ExecuteDataTable(strSql, "Properties", strRetMsg)
        If dtableProperties2 Is Nothing Then
            GoTo ExitFunction
        End If
        mvarPropertyValueDataView = New DataView(dtableProperties2) ' Save result set for filtering

ExitFunction:
        dbConn.Close()
        Return strRetMsg

    End Function

    ''' <summary>
    ''' Runs both on user selection and by direct calls from Initialize. The selected category ID is
    ''' placed between quotes in the filter strings.
    ''' </summary>
    Private Sub cbxCategory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxCategory.SelectedIndexChanged

        Dim strRetMsg As String = String.Empty

        ' Refresh property list boxes with values from tables
        ' - if present, reset to indicated values
        '
        If Not Initialized Then
            Exit Sub
        End If

        Dim intPropertyCount As Integer
        Dim strCategoryID As String = String.Empty
        ' With no category selected, the count is 0, and the loop below hides every slot.
        If cbxCategory.SelectedItem Is Nothing Then
            intPropertyCount = 0
        Else
            strCategoryID = CType(cbxCategory.SelectedItem, SwListBoxItem).ValueText
            PropertyDataView.RowFilter = "CategoryID = '" & strCategoryID & "'"
            intPropertyCount = PropertyDataView.Count
        End If

        ' Hide any property controls that won't be used
        Dim intPropertyNumber As Integer
        For intPropertyNumber = 1 To 20
            Me.PropertyIsActive(intPropertyNumber) = intPropertyNumber <= intPropertyCount
            Me.Labels(intPropertyNumber).Visible = intPropertyNumber <= intPropertyCount
            Me.ComboBoxes(intPropertyNumber).Visible = intPropertyNumber <= intPropertyCount
        Next

        ' Property rows come in PropertyDisplayOrder, so row n-1 of the filtered view always fills
        ' slot n. The code position of each property therefore depends on that order.
        For intPropertyNumber = 1 To intPropertyCount

            ' Load property name and id from stored property
            Dim drowProperty As DataRow = PropertyDataView(intPropertyNumber - 1).Row
            Dim strPropertyID As String = SwDataRow.GetStringValue(drowProperty, "PropertyID", "", "")  ' tblSystemLibraryProperties.PropertyID

            Labels(intPropertyNumber).Text = SwDataRow.GetStringValue(drowProperty, "PropertyName", "", "") & ":"

            ' Load values for property from stored property values
            PropertyValueDataView.RowFilter = "CategoryID = '" & strCategoryID & _
                                              "' AND PropertyID = '" & strPropertyID & "'"
            ' Clearing the items also drops the previous selection, so a new category starts with
            ' every slot unselected.
            ComboBoxes(intPropertyNumber).Items.Clear()
            ComboBoxes(intPropertyNumber).Text = String.Empty
            Dim drowv As DataRowView
            ' Each value item shows PropertyValueDisplayText and carries PropertyValue, the single
            ' character that goes into the code.
            For Each drowv In PropertyValueDataView
                ComboBoxes(intPropertyNumber).Items.Add(New SwListBoxItem( _
                   SwDataRow.GetStringValue(drowv.Row, "PropertyValueDisplayText", "", ""), _
                   SwDataRow.GetStringValue(drowv.Row, "PropertyValue", "", "")))
            Next

        Next

        ' Notify event
        RaiseEvent CategoryChanged(Me, New System.EventArgs)

ExitFunction:
        If strRetMsg <> "" Then
            MessageBox.Show(strRetMsg)
        End If
    End Sub

    ''' <summary>
    ''' Attached to every property combobox in CreatePropertyListBoxes.
    ''' </summary>
    Private Sub OnPropertyValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Relay event with this control's context

        ' Notify event
        RaiseEvent PropertyValueChanged(Me, New System.EventArgs)

    End Sub

    ''' <summary>
    ''' Returns the category ID followed by one character per active slot, using "A" for a slot with
    ''' nothing selected. For example, category "03" with three properties, where only slot 2 is
    ''' unselected and the others hold "B" and "C", gives "03BAC".
    ''' </summary>
    Private Function GetPropertyCodeString() As String
        ' Build a code string from the current category and property selections

        If cbxCategory.SelectedItem Is Nothing Then
            GetPropertyCodeString = String.Empty
            Exit Function
        End If

        Dim strCategoryID As String = CType(cbxCategory.SelectedItem, SwListBoxItem).ValueText
        ' A category whose ID has a numeric value of 0 produces an empty code, matching how
        ' Initialize treats such a prefix.
        If Val(strCategoryID) = 0 Then
            GetPropertyCodeString = String.Empty
            Exit Function
        End If

        GetPropertyCodeString = strCategoryID

        Dim intPropertyNumber As Integer
        For intPropertyNumber = 1 To 20

            If Not Me.PropertyIsActive(intPropertyNumber) Then Exit For

            Dim lbxValue As SwListBoxItem = CType(ComboBoxes(intPropertyNumber).SelectedItem, SwListBoxItem)
            If lbxValue Is Nothing Then
                GetPropertyCodeString &= "A" ' Property is empty
            Else
                GetPropertyCodeString &= lbxValue.ValueText

            End If

        Next

        Return GetPropertyCodeString

    End Function

    ' 2003-10-09 Changed to use stored description instead of generated values
    Public Function GetCategoryName(ByVal strCategoryCode As String) As String
        strCategoryCode = SwString.StrLeft(strCategoryCode, 2)

        Dim itm As SwListBoxItem
        For Each itm In cbxCategory.Items

            If itm.ValueText = strCategoryCode Then
                Return itm.DisplayText
            End If

        Next

        Return String.Empty

    End Function

    ' 2009-03-10 Add property listing for PartPropertiesControl
    Public Function GetPropertiesForRtfDisplay() As String
        If cbxCategory.Text = "" Then
            Return String.Empty
        End If

        Dim strRtf As New StringBuilder
        strRtf.Append("\b System Category:\b0  " & cbxCategory.Text & " \par ")
        strRtf.Append("\b System Properties:\b0  " & Me.GetPropertyValuesForDisplay() & " \par ")

        Return strRtf.ToString
    End Function

    ''' <summary>
    ''' Lists only slots with SelectedIndex greater than 0, so both an unselected slot and the first
    ''' item in the list are left out. Entries are joined by "; ", with the label colon removed and
    ''' the value in italics, as in "Size=\i Large\i0 ; Color=\i Red\i0 ".
    ''' </summary>
    Public Function GetPropertyValuesForDisplay() As String

        Dim blnHasValue As Boolean
        Dim strRtf As New StringBuilder
        Dim intPropertyNumber As Integer
        For intPropertyNumber = 1 To 20

            If Not Me.PropertyIsActive(intPropertyNumber) Then Exit For

            If CType(ComboBoxes(intPropertyNumber), ComboBox).SelectedIndex > 0 Then
                If blnHasValue Then strRtf.Append("; ")
                strRtf.Append(Labels(intPropertyNumber).Text.Replace(":", "") & "=\i " & CType(ComboBoxes(intPropertyNumber), ComboBox).Text & "\i0 ")
                blnHasValue = True
            End If

        Next

        ' Appended even when no value qualifies, so the result is never empty.
        strRtf.Append(" \par ")

        Return strRtf.ToString

    End Function

End Class
