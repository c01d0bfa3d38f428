#Region "Imports"

Imports System.ComponentModel

Imports Aldenor.Qt.DistributedX.Base

#End Region

Namespace Dx.Editors

    ''' <summary>
    ''' Editor for a property backed by VeltaLiaDxEnum(Of T). T must be an enumeration, since
    ''' PopulateComboBox lists its members with Enum.GetNames. A combo box picks the member, and a
    ''' text box beside it takes free text when the "other" member is chosen.
    ''' </summary>
    Public Class VeltaLiaDxEnumEditor(Of T)
        Inherits VeltaLiaDxEditor

#Region "Nested Classes"

        ''' <summary>
        ''' Combo box item for one enum member. The combo shows Description through ToString, while
        ''' equality looks only at Value, the member name.
        ''' </summary>
        Private Class VeltaLiaEnumPair

            Public Description As String
            Public Value As String

            Public Overrides Function ToString() As String
                Return Me.Description
            End Function

            Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
                If TypeOf (obj) Is VeltaLiaEnumPair Then
                    Dim ep As VeltaLiaEnumPair = CType(obj, VeltaLiaEnumPair)
                    Return Me.Value.Equals(ep.Value)
                Else
                    ' A non-pair is compared by its string form, so a pair equals the plain member
                    ' name. The combo is selected by assigning that string to SelectedItem.
                    Return Me.Value.Equals(obj.ToString)
                End If
            End Function


        End Class

#End Region

#Region "Private Properties"

        Private WithEvents cbxEnumOptions As System.Windows.Forms.ComboBox
        Private WithEvents txtOtherText As System.Windows.Forms.TextBox
        Private WithEvents mvarDxEnum As VeltaLiaDxEnum(Of T)
        Private mvarReadOnly As Boolean

#End Region

#Region "Constructors"

        Public Sub New(ByVal dxEnum As VeltaLiaDxEnum(Of T), ByVal boolReadOnly As Boolean)
            MyBase.New()
            Me.cbxEnumOptions = New System.Windows.Forms.ComboBox
            Me.txtOtherText = New System.Windows.Forms.TextBox
            mvarDxEnum = dxEnum
            mvarReadOnly = boolReadOnly
        End Sub

#End Region

#Region "Private Overrides and Implements"

        Public Overrides ReadOnly Property PropertyName() As String
            Get
                Return mvarDxEnum.OwnerNodeProperty.PropertyDefintion.PropertyLabel
            End Get
        End Property

        Public Overrides Function RenderProperty() As System.Windows.Forms.Control

            If Me.mvarDxEnum.OwnerNodeProperty.PropertyDefintion.DontAllowUserEdit Or _
                mvarReadOnly Then Me.cbxEnumOptions.Enabled = False

            ' Subs ShowHideOtherTextBox
            ' PopulateComboBox 
            ' Setup Label lblStar
            PopulateComboBox(Me.cbxEnumOptions)
            InitializeLabel()
            ' Cleared only after PopulateComboBox, which sets both the selection and the other
            ' text; either change handler can mark the editor dirty.
            IsDirty = False

            ' Text button
            ' Align with other property dx
            Me.txtOtherText.Location = New Global.System.Drawing.Point(Me.cbxEnumOptions.Width + 2, 1)
            ' Size available to text
            Me.txtOtherText.Width = 150
            ' Align with other property dx
            Me.lblStar.Location = New Global.System.Drawing.Point(Me.cbxEnumOptions.Width + 104, 2)
            ' Provisional position; ShowHideOtherTextBox below moves the star next to the combo or
            ' past the text box.
            Me.lblStar.Height = Me.cbxEnumOptions.Height

            ' Add custom controls to the container panel
            Me.pnlContainer.Controls.Add(Me.cbxEnumOptions)
            Me.pnlContainer.Controls.Add(Me.txtOtherText)
            Me.pnlContainer.Controls.Add(Me.lblStar)

            ' Provisional as well; ShowHideOtherTextBox recomputes the width once visibility is
            ' known.
            Me.pnlContainer.Width = Me.cbxEnumOptions.Width + 10
            Me.pnlContainer.Height = Me.cbxEnumOptions.Height

            ' Show or hide the other text box
            ShowHideOtherTextBox()

            ' Return result
            Return Me.pnlContainer

        End Function

        ''' <summary>
        ''' The text box is shown only when other values are allowed and the selected member name
        ''' matches OtherValue; with nothing selected it is hidden. A combo 125 wide puts the star
        ''' at 127 and the panel at 135 when hidden, or at 279 and 287 with the 150-wide text box
        ''' shown.
        ''' </summary>
        Private Sub ShowHideOtherTextBox()

            ' Determine routine exists so the routine is not called on every textchanged event of the combobox
            Dim epSelected As VeltaLiaEnumPair = Me.cbx_SelectedItem
            Dim blnShowOtherText As Boolean = _
                Me.mvarDxEnum.AllowsOtherValue AndAlso _
                Me.EnumPairIsOtherValue(epSelected)
            Me.txtOtherText.Visible = blnShowOtherText

            Me.lblStar.Location = New Global.System.Drawing.Point(Me.cbxEnumOptions.Width + _
                Aldenor.Types.SwInteger.IIf(blnShowOtherText, Me.txtOtherText.Width + 4, 2), _
                Me.lblStar.Location.Y)

            Me.pnlContainer.Width = Me.cbxEnumOptions.Width + _
                Aldenor.Types.SwInteger.IIf(blnShowOtherText, Me.txtOtherText.Width + 12, 10)

        End Sub

        Public Sub PopulateComboBox(ByVal cbx As System.Windows.Forms.ComboBox)

            ' Create a graphics box
            Dim fltMaxWidth As Single = 0.0
            ' Each description is measured so the combo fits the widest one plus 25; a widest text
            ' of 100 pixels gives a width of 125.
            Dim gfx As System.Drawing.Graphics = cbx.CreateGraphics

            ' Loop the ID names in the enum
            '  split them into description and value
            Dim names() As String = System.Enum.GetNames(GetType(T))
            For Each name As String In names
                Dim ep As New VeltaLiaEnumPair
                ep.Description = name
                ep.Value = name
                Dim info As System.Reflection.FieldInfo = GetType(T).GetField(name)
                ' Only the first VeltaLiaEnumDescriptionAttribute is used; without one the member name
                ' is shown.
                Dim objAttributes() As Object = info.GetCustomAttributes(GetType(VeltaLiaEnumDescriptionAttribute), True)
                If objAttributes.Length > 0 Then
                    ep.Description = CType(objAttributes(0), VeltaLiaEnumDescriptionAttribute).Description
                End If

                ' Members described as "*" are left out of the list and out of the width
                ' measurement, so they cannot be picked.
                If ep.Description <> "*" Then
                    ' Measure the size of the string
                    Dim sfNameSize As System.Drawing.SizeF = gfx.MeasureString(ep.Description, Me.cbxEnumOptions.Font)

                    ' Must be greater than the maxwidth and min width
                    If sfNameSize.Width > fltMaxWidth Then fltMaxWidth = sfNameSize.Width

                    cbx.Items.Add(ep)
                End If
            Next

            ' Do not add padding. Vertical scroller bar consumes a very long drop down
            cbx.Width = CInt(fltMaxWidth) + 25

            ' Create pair for selected item
            Dim epSelected As New VeltaLiaEnumPair
            epSelected.Value = mvarDxEnum.Value.ToString
            epSelected.Description = epSelected.Value
            ' Finds the matching pair through the string branch of its Equals.
            cbx.SelectedItem = mvarDxEnum.Value.ToString

            ' Set other text
            txtOtherText.Text = Me.mvarDxEnum.OtherText

            ' Dispose the graphics container
            gfx.Dispose()

        End Sub

        ''' <summary>
        ''' No checks for this editor; it always reports no error.
        ''' </summary>
        Public Overrides Function ValidateProperty() As String
            ' Pass all error checking functions here
            Return String.Empty
        End Function

        Public Overrides Function SaveProperty() As String
            Dim strError As String = String.Empty
            Dim strParseError As String

            ' Save property wihtout asking. This will allow the code
            '  in the save property chage to be fired in the entity
            '  text property chage
            Dim ep As VeltaLiaEnumPair = CType(Me.cbxEnumOptions.SelectedItem, VeltaLiaEnumPair)
            strParseError = String.Empty
            ' Assigning Value raises ValueChanged, whose handler reselects the combo before
            ' OtherText is written. ShowHideOtherTextBox runs again after both are stored, and the
            ' flag is cleared last so selection changes raised during the save do not leave it
            ' set.
            Me.mvarDxEnum.Value = Me.mvarDxEnum.ParseObject(ep.Value, strParseError)

            ' Set other text
            Me.mvarDxEnum.OtherText = Me.txtOtherText.Text
            ShowHideOtherTextBox()

            ' Reset flag
            Me.Isdirty = False

            Return strError

        End Function

        ''' <summary>
        ''' Returns Nothing when no item is selected.
        ''' </summary>
        Private Function cbx_SelectedItem() As VeltaLiaEnumPair
            ' Shortcut function to the seleced enum
            Return CType(Me.cbxEnumOptions.SelectedItem, VeltaLiaEnumPair)
        End Function

        ''' <summary>
        ''' Compares by member name against the string form of OtherValue; Nothing, or an enum
        ''' without other values, gives False.
        ''' </summary>
        Private Function EnumPairIsOtherValue(ByVal valuePair As VeltaLiaEnumPair) As Boolean

            ' Performance savings
            If valuePair Is Nothing Then Return False

            ' Performance savings
            If Not Me.mvarDxEnum.AllowsOtherValue Then Return False

            ' Compare value
            Dim strValue As String = valuePair.Value
            Return strValue = Me.mvarDxEnum.OtherValue.ToString

        End Function

#End Region

#Region "Event Handlers"

        ' Prefix event handler name with variable name as per standards.
        ' No need for underscore in name, such as Private Sub btnSave_Click().  Instead, should use btnConnection_Click() if the
        '  variable name of the button changed to btnConnection, if it has a click handler.
        Public Sub cbx_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxEnumOptions.SelectedIndexChanged
            ' Event handler for a combobox. Indicate isdirty when the
            '  current index changed and it is different from the current value

            ' Check if different
            Dim ep As VeltaLiaEnumPair = cbx_SelectedItem()
            ' This only sets the flag; picking the stored member again does not clear it.
            If Not ep.Value.Equals(mvarDxEnum.Value.ToString) Then Me.Isdirty = True

            ' When no longer other value, set otherText to string.empty
            '  dont do otherText.text = string.empty since that will 
            '  trigger the save and enter an empty row in the table
            '  despite soft delete of row
            ' Any change in enum selection triggers a reset of the otherText
            Me.ShowHideOtherTextBox()

            ' Moves input straight to the free text once the other member is chosen.
            If (Me.EnumPairIsOtherValue(ep)) Then Me.txtOtherText.Focus()

        End Sub

        ''' <summary>
        ''' Any text change, including one made in code, marks the editor dirty.
        ''' </summary>
        Public Sub txtOtherText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtOtherText.TextChanged

            Me.Isdirty = True

        End Sub

        ''' <summary>
        ''' Keeps the combo in step when the value changes elsewhere. The selection handler then
        ''' finds the item equal to the stored value and leaves the flag alone.
        ''' </summary>
        Public Sub Property_ValueChanged(ByVal sender As Object, _
                ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs) Handles mvarDxEnum.ValueChanged

            ' Restore the value
            '  do not use value directly in case has invalid value
            '  since dont want to reload pristine value into grid
            '  only restoring dx and ctl str
            Dim epSelected As New VeltaLiaEnumPair
            epSelected.Value = mvarDxEnum.Value.ToString
            epSelected.Description = epSelected.Value

            Me.cbxEnumOptions.SelectedItem = mvarDxEnum.Value.ToString

            ' Insure otherText is not visible
            Me.ShowHideOtherTextBox()

        End Sub

#End Region

    End Class

End Namespace
