' Defines the tab-page control kinds. Each one reads its settings from an XML element and builds
' its WinForms control, keeping it in MyBase.Control. It moves the control's value to and from the
' Visio shape cell named "User." plus the control name. In diagnostic mode the code puts in XML
' defaults, names or random values instead of cell contents. DsUcTabPageIoPointTable loads column
' definitions and row points from XML, then lays them out as a grid in a TableLayoutPanel. The
' grid has one row per displayed point and one column per column definition, and a new control is
' created for each cell.
Imports System.Windows.Forms
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Xml

Imports Aldenor.Types
Imports Aldenor.Xml

#Region "Label"
Public Class DsUcTabPageLabel
    Inherits DsUcTabPageControl
    Public Property TextAlign As ContentAlignment

    Public Overrides Sub LoadFromXml(ByVal xmlControl As XmlElement)
        MyBase.LoadFromXml(xmlControl)
        ' A missing TextAlign attribute gives MiddleLeft.
        Me.TextAlign = SwXml.GetAttributeEnum(Of ContentAlignment)(xmlControl, "TextAlign", ContentAlignment.MiddleLeft)
    End Sub

    Public Overrides Function CreateWinFormControl() As System.Windows.Forms.Control
        Dim lbl As New Label
        lbl.Name = Me.Name
        lbl.Text = Me.Text
        lbl.Anchor = Me.Anchor
        lbl.AutoSize = True
        lbl.TextAlign = Me.TextAlign
        ' A width is applied only when it is positive; otherwise the size comes from AutoSize.
        If Me.Width > 0 Then lbl.Width = Me.Width
        MyBase.Control = lbl
        Return lbl
    End Function
End Class
#End Region

#Region "CheckBox"
Public Class DsUcTabPageCheckBox
    Inherits DsUcTabPageControl
    Public Property Checked As Boolean = False

    Public Overrides Sub LoadFromXml(ByVal xmlControl As XmlElement)
        MyBase.LoadFromXml(xmlControl)
        Me.Checked = SwXml.GetAttributeBoolean(xmlControl, "Checked", False)
    End Sub

    Public Overrides Function CreateWinFormControl() As System.Windows.Forms.Control
        Dim chk As New CheckBox
        chk.Name = Me.Name
        chk.Text = Me.Text
        chk.Anchor = Me.Anchor
        chk.CheckAlign = ContentAlignment.MiddleLeft
        chk.AutoSize = True
        ' An explicit positive width wins; without one, an empty caption gets a fixed 20-pixel
        ' width, and any other caption keeps its AutoSize width.
        If Me.Width > 0 Then
            chk.Width = Me.Width
        ElseIf Me.Text = String.Empty Then 'no text should result in a small checkbox width
            chk.Width = 20
        End If
        ' The handler clears the check whenever the box becomes disabled, for example when
        ' OnEnableDisable turns the control off, but only if ClearOnDisable is set.
        AddHandler chk.EnabledChanged, AddressOf chk_OnEnabledChanged
        MyBase.Control = chk
        Return chk
    End Function
    Public Overrides Sub LoadFormValueFromShape(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal ctrl As System.Windows.Forms.Control, ByVal boolUseDiagnosticValues As Boolean)
        Dim chk As CheckBox = CType(ctrl, CheckBox)
        ' Diagnostic loading uses the Checked value read from XML, and the shape cell is not read.
        If boolUseDiagnosticValues Then
            chk.Checked = Me.Checked
        Else
            ' A control named "chkAlarm" reads the cell "User.chkAlarm".
            chk.Checked = Aldenor.Office.SwVisioShape.GetCellBooleanValue(shp, "User." & ctrl.Name)
        End If

    End Sub

    Public Overrides Sub SaveFormValueToShape(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal ctrl As System.Windows.Forms.Control, ByVal boolSetToDiagnosticValue As Boolean, ByVal boolSetToDefaultValue As Boolean)
        Dim chk As CheckBox = CType(ctrl, CheckBox)
        'If this is for the EK, we want all checkboxes to be checked so the user can troubleshoot the entire form easier. 
        If boolSetToDiagnosticValue Then
            ' The forced check is kept on the form and is also what gets written to the cell
            ' below.
            chk.Checked = True
        End If

        Aldenor.Office.SwVisioShape.SetCellBooleanValue(shp, "User." & ctrl.Name, chk.Checked)
    End Sub

    'when disabled, uncheck it
    Public Sub chk_OnEnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim chk As CheckBox = CType(sender, CheckBox)
        If Me.ClearOnDisable AndAlso chk.Enabled = False Then
            chk.Checked = False
        End If
    End Sub
End Class
#End Region

#Region "Numeric UpDown"
Public Class DsUcTabPageNumericUpDown
    Inherits DsUcTabPageControl
    Public Property Minimum As Double = 0
    Public Property Maximum As Double = 100
    Public Property DefaultValue As Double = 0

    Public Overrides Sub LoadFromXml(ByVal xmlControl As XmlElement)
        MyBase.LoadFromXml(xmlControl)
        ' A missing attribute gives the same value as the property initializers above, so an
        ' element without Maximum gets a maximum of 100.
        Me.Minimum = SwXml.GetAttributeDouble(xmlControl, "Minimum", 0)
        Me.Maximum = SwXml.GetAttributeDouble(xmlControl, "Maximum", 100)
        Me.DefaultValue = SwXml.GetAttributeDouble(xmlControl, "DefaultValue", 0)
    End Sub

    Public Overrides Function CreateWinFormControl() As System.Windows.Forms.Control
        Dim num As New NumericUpDown
        num.Name = Me.Name
        num.Text = Me.Text
        ' Double bounds are converted to Decimal because NumericUpDown stores Decimal values.
        num.Minimum = CDec(Me.Minimum)
        num.Maximum = CDec(Me.Maximum)
        Aldenor.Windows.Forms.SwNumericUpDown.SetValue(num, Me.DefaultValue)
        num.Anchor = Me.Anchor
        If Me.Width > 0 Then num.Width = Me.Width
        MyBase.Control = num
        Return num
    End Function
    Public Overrides Sub LoadFormValueFromShape(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal ctrl As System.Windows.Forms.Control, ByVal boolUseDiagnosticValues As Boolean)
        If boolUseDiagnosticValues Then
            Aldenor.Windows.Forms.SwNumericUpDown.SetValue(CType(ctrl, NumericUpDown), Me.DefaultValue)
        Else
            Aldenor.Windows.Forms.SwNumericUpDown.SetValue(CType(ctrl, NumericUpDown), CDec(Aldenor.Office.SwVisioShape.GetCellDoubleValue(shp, "User." & ctrl.Name)))
        End If
    End Sub
    Public Overrides Sub SaveFormValueToShape(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal ctrl As System.Windows.Forms.Control, ByVal boolSetToDiagnosticValue As Boolean, ByVal boolSetToDefaultValue As Boolean)
        Dim num As NumericUpDown = CType(ctrl, NumericUpDown)

        'set an integer number between min/max and text controls that contain an integer value
        If boolSetToDiagnosticValue Then
            ' The tick count is reduced modulo Int32.MaxValue so that the seed fits CInt.
            Dim rnd As New Random(CInt(Microsoft.VisualBasic.Now.Ticks Mod 2147483647))
            ' Random.Next excludes its upper bound, so with Minimum 0 and Maximum 100 the value
            ' falls in 0 to 99. CInt rounds fractional bounds first, and Next throws if Minimum
            ' exceeds Maximum.
            num.Value = CDec(rnd.Next(CInt(num.Minimum), CInt(num.Maximum)))
        End If
        ' The Decimal value is stored back as a Double cell value.
        Aldenor.Office.SwVisioShape.SetCellDoubleValue(shp, "User." & ctrl.Name, CDbl(num.Value))
    End Sub
End Class
#End Region

#Region "TextBox"
Public Class DsUcTabPageTextBox
    Inherits DsUcTabPageControl
    Public Property TextAlign As HorizontalAlignment = HorizontalAlignment.Left
    Public Overrides Sub LoadFromXml(ByVal xmlControl As XmlElement)
        MyBase.LoadFromXml(xmlControl)
        Me.TextAlign = SwXml.GetAttributeEnum(Of HorizontalAlignment)(xmlControl, "TextAlign", HorizontalAlignment.Left)
    End Sub

    Public Overrides Function CreateWinFormControl() As System.Windows.Forms.Control
        Dim txt As New TextBox
        txt.Name = Me.Name
        txt.Text = Me.Text
        txt.Anchor = Me.Anchor
        txt.TextAlign = Me.TextAlign
        If Me.Width > 0 Then
            txt.Width = Me.Width
        Else
            ' Without a positive width, text boxes get 75 pixels.
            txt.Width = 75
        End If
        MyBase.Control = txt
        Return txt
    End Function
    Public Overrides Sub LoadFormValueFromShape(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal ctrl As System.Windows.Forms.Control, ByVal boolUseDiagnosticValues As Boolean)
        Dim txt As TextBox = CType(ctrl, TextBox)

        'For the registration ctrlResult window, display the name of control results instead of geometry's cell results
        If boolUseDiagnosticValues Then
            ' Diagnostic loading shows text derived from the control name by
            ' SwString.StrRightAfterLastString with "_" as the separator, and the cell is not
            ' read.
            txt.Text = Aldenor.Types.SwString.StrRightAfterLastString(ctrl.Name, "_", "")
        Else
            txt.Text = Aldenor.Office.SwVisioShape.GetCellStringValue(shp, "User." & ctrl.Name)
        End If
    End Sub

    Public Overrides Sub SaveFormValueToShape(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal ctrl As System.Windows.Forms.Control, ByVal boolSetToDiagnosticValue As Boolean, ByVal boolSetToDefaultValue As Boolean)
        ' Precedence: non-empty DefaultText when defaults are requested, then diagnostic text,
        ' otherwise the user's current text is kept. Whichever applies, the control's Text is what
        ' is written, so the form and the cell agree.
        If boolSetToDefaultValue AndAlso Me.DefaultText <> String.Empty Then
            'if there is default text specified, always use that.
            ctrl.Text = Me.DefaultText
        ElseIf boolSetToDiagnosticValue Then 'if troubleshooting/testing mode, the text will default to the textbox name to identify the controls (for registration etc)
            If Me.Text <> String.Empty Then
                ctrl.Text = Me.Text
            Else
                ctrl.Text = Aldenor.Types.SwString.StrRightAfterLastString(ctrl.Name, "_", "")
            End If
        End If
        Aldenor.Office.SwVisioShape.SetCellStringValue(shp, "User." & ctrl.Name, ctrl.Text)
    End Sub
End Class
#End Region

#Region "ListBox"
Public Class DsUcTabPageListBox
    Inherits DsUcTabPageControl

End Class
#End Region

#Region "IP Address"
Public Class DsUcTabPageIpAddress
    Inherits DsUcTabPageControl

    Public Overrides Function CreateWinFormControl() As System.Windows.Forms.Control
        Dim txt As New VeltaLiaIpAddressMaskedEditControl
        txt.Name = Me.Name
        txt.Text = Me.Text
        txt.Anchor = Me.Anchor
        If Me.Width > 0 Then txt.Width = Me.Width
        MyBase.Control = txt
        Return txt
    End Function
    Public Overrides Sub LoadFormValueFromShape(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal ctrl As System.Windows.Forms.Control, ByVal boolUseDiagnosticValues As Boolean)
        Dim txt As VeltaLiaIpAddressMaskedEditControl = CType(ctrl, VeltaLiaIpAddressMaskedEditControl)
        ' The cell is read whether or not diagnostic values are asked for.
        txt.Text = Aldenor.Office.SwVisioShape.GetCellStringValue(shp, "User." & ctrl.Name)
    End Sub

    Public Overrides Sub SaveFormValueToShape(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal ctrl As System.Windows.Forms.Control, ByVal boolSetToDiagnosticValue As Boolean, ByVal boolSetToDefaultValue As Boolean)
        Dim ipaddress As VeltaLiaIpAddressMaskedEditControl = CType(ctrl, VeltaLiaIpAddressMaskedEditControl)
        If boolSetToDiagnosticValue Then
            Dim rnd As New Random(CInt(Microsoft.VisualBasic.Now.Ticks Mod 2147483647))
            ipaddress.DottedQuadValue = rnd.Next(0, 255).ToString & "." & rnd.Next(0, 255).ToString & "." & rnd.Next(0, 255).ToString & "." & rnd.Next(0, 255).ToString
        End If
        Aldenor.Office.SwVisioShape.SetCellStringValue(shp, "User." & ctrl.Name, ipaddress.Text)
    End Sub
End Class
#End Region

#Region "Radio Buttons"
Public Class DsUcTabPageRadioButtons
    Inherits DsUcTabPageControl

    Public Overrides Sub SaveFormValueToShape(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal ctrl As System.Windows.Forms.Control, _
                                              ByVal boolSetToDiagnosticValue As Boolean, ByVal boolSetToDefaultValue As Boolean)
        ' These radio buttons are handled as a ComboBox; the cast throws InvalidCastException for
        ' any other control type.
        Dim radiobutton As ComboBox = CType(ctrl, ComboBox)
        'If this is for the EK, we want the radio buttons to be random. Otherwise, they will all be checked for easier troubleshooting.
        If boolSetToDiagnosticValue Then
            Dim rnd As New Random(CInt(Microsoft.VisualBasic.Now.Ticks Mod 2147483647))
            ' Next excludes its upper bound, so the index runs from 0 to Count - 1. An empty
            ' list is left unselected.
            If radiobutton.Items.Count > 0 Then
                ' An item count of 3 gives an index of 0, 1 or 2.
                radiobutton.SelectedIndex = rnd.Next(0, radiobutton.Items.Count)
            End If
        End If
        ' The stored value is the displayed text of the selected item, not its index.
        Aldenor.Office.SwVisioShape.SetCellStringValue(shp, "User." & ctrl.Name, ctrl.Text)
    End Sub

End Class
#End Region

Public Class DsUcTabPageIoPointTable
    Public Property TabPageRowPoints As DsUcPointList = New DsUcPointList
    Public Property TabPageColumns As DsUcTabPageControlList = New DsUcTabPageControlList
    Public Property EnablerValueID As String = String.Empty

    Public Overridable Sub LoadFromXml(ByVal xmlParent As XmlElement, ByVal controller As DsUcController)

        ' A missing EnablerValueID attribute leaves an empty string.
        Me.EnablerValueID = SwXml.GetAttributeString(xmlParent, "EnablerValueID", String.Empty)
        Dim xmlColumns As XmlElement = SwXml.FindChildElementByName(xmlParent, "Columns", False)
        Dim xmlRowPoints As XmlElement

        ' The Columns and RowPoints child elements are optional. A missing one leaves its list
        ' empty, and CreateIoPointsTabPageControls then draws nothing.
        If xmlColumns IsNot Nothing Then Me.TabPageColumns.LoadFromXml(xmlColumns, controller, String.Empty, "Column")
        xmlRowPoints = SwXml.FindChildElementByName(xmlParent, "RowPoints", False)
        If xmlRowPoints IsNot Nothing Then Me.TabPageRowPoints.LoadFromXml(xmlRowPoints, controller)
    End Sub

    Public Sub CreateIoPointsTabPageControls(ByRef tp As TabPage, ByVal panelLayout As TableLayoutPanel, ByVal boolShowCellBorders As Boolean)
        Dim currentColumn As ColumnStyle
        If TabPageColumns.Count = 0 OrElse TabPageRowPoints.Count = 0 Then Exit Sub
        Dim pnt As DsUcPoint
        With panelLayout
            Dim columnstyles As TableLayoutColumnStyleCollection
            Dim colStart As ColumnStyle
            Dim colNext As ColumnStyle
            Dim colControl As ColumnStyle
            Dim ctrlIO As DsUcTabPageControl
            Dim ctrlNewWinFormControl As System.Windows.Forms.Control
            Dim iColumn As Integer
            Dim iRow As Integer

            'column widths
            columnstyles = panelLayout.ColumnStyles
            ' Column 0 holds the row labels. Its ColumnStyle object is kept in currentColumn, so
            ' widening it for each row label later resizes that column in place.
            colStart = New ColumnStyle
            colStart.SizeType = SizeType.Absolute
            currentColumn = colStart
            columnstyles.Add(currentColumn)

            'Set the column widths from the listed column headers
            For iColumn = 0 To TabPageColumns.Count - 1
                ctrlIO = TabPageColumns(iColumn)
                Dim lblHeader As New Label
                lblHeader.Name = "ColumnLabel_" & (iColumn + 1).ToString
                ' A "|" in a title becomes a line break, so "Alarm|Delay" shows on two lines.
                lblHeader.Text = ctrlIO.Title.Replace("|", vbNewLine)
                lblHeader.TextAlign = ContentAlignment.MiddleCenter
                lblHeader.AutoSize = True
                lblHeader.Anchor = AnchorStyles.Bottom
                ' Headers go in row 0 at column iColumn + 1 because column 0 is kept for the row
                ' labels.
                panelLayout.Controls.Add(lblHeader, iColumn + 1, 0)

                ctrlIO.HeaderWidth = lblHeader.Width 'when the column is wider because variables are lists, this will be used to find the labels width (column width is always wider than label width)

                colStart = New ColumnStyle
                colStart.SizeType = SizeType.Absolute
                ' Each data column starts 20 pixels wider than its header: a header 60 wide gives
                ' a column width of 80.
                colStart.Width = lblHeader.Width + 20 'set to 20 as between column spacer
                colNext = colStart
                columnstyles.Add(colNext)
            Next

            'rows
            For iRow = 0 To Me.TabPageRowPoints.Count - 1
                pnt = Me.TabPageRowPoints(iRow)
                ' Hidden points are skipped, but iRow still advances, so their grid row stays
                ' empty.
                If pnt.PointDisplay = False Then Continue For

                Dim ctrlRowTerminal As DsUcTerminalBase = pnt.TerminalA
                Dim lblRow As New Label
                lblRow.Name = String.Format("lbl_Row_{0}", pnt.PointID)
                lblRow.AutoSize = True
                lblRow.Anchor = AnchorStyles.None
                lblRow.Text = pnt.PointText
                If String.IsNullOrEmpty(lblRow.Text) AndAlso ctrlRowTerminal IsNot Nothing Then lblRow.Text = ctrlRowTerminal.TerminalText
                ' The label is put on the tab page only long enough to read its width, then moved
                ' into the grid. Column 0 grows to the widest row label plus 10.
                tp.Controls.Add(lblRow)
                currentColumn.Width = System.Math.Max(lblRow.Width + 10, currentColumn.Width)
                tp.Controls.Remove(lblRow)
                panelLayout.Controls.Add(lblRow, 0, iRow + 1)

                For iColumn = 0 To TabPageColumns.Count - 1
                    ctrlIO = TabPageColumns(iColumn)
                    ' A column with RowSpan 2 creates controls only on rows 0, 2, 4 and so on,
                    ' each spanning two rows. The row count includes skipped hidden points.
                    If ctrlIO.RowSpan > 1 AndAlso (iRow Mod ctrlIO.RowSpan) <> 0 Then Continue For
                    ' One column definition object is reused for every row. NameSuffix is set to
                    ' the point ID before each CreateWinFormControl call, and for the kinds in
                    ' this file MyBase.Control then holds the latest cell's control.
                    ctrlIO.NameSuffix = pnt.PointID
                    ctrlNewWinFormControl = ctrlIO.CreateWinFormControl()

                    colControl = columnstyles(iColumn + 1)
                    ' A control wider than its column widens the column to the control width plus
                    ' 10.
                    If ctrlNewWinFormControl.Width > colControl.Width Then
                        colControl.Width = ctrlNewWinFormControl.Width + 10
                    End If
                    ' In a TableLayoutPanel, an Anchor of None centres the control in its cell.
                    ctrlNewWinFormControl.Anchor = AnchorStyles.None
                    panelLayout.Controls.Add(ctrlNewWinFormControl, iColumn + 1, iRow + 1)
                    If ctrlIO.RowSpan > 1 Then
                        ''Spanning a number of rows (a bit more advanced: not all cells need to span the same number of rows)
                        panelLayout.SetRowSpan(ctrlNewWinFormControl, ctrlIO.RowSpan)
                    End If
                Next

                'set the column widths and events for visibility
                Me.TabPageColumns.CreateCheckboxEnablerEvents(Nothing, iRow)
                Me.TabPageColumns.CreateComboboxEnablerEvents(Nothing, iRow)

                Dim lblSeparator As New Label
                ' An empty label fills the extra column after the last data column.
                panelLayout.Controls.Add(lblSeparator, TabPageColumns.Count + 1, iRow + 1)
            Next
            'add a lbl for each last cell
            For iColumn = 0 To Me.TabPageColumns.Count
                Dim lblGhost As New Label
                panelLayout.Controls.Add(lblGhost, iColumn, TabPageRowPoints.Count + 1)
            Next
        End With
    End Sub
End Class

#Region "IoPointTableList"
Public Class DsUcTabPageIoPointTableList
    Inherits List(Of DsUcTabPageIoPointTable)
End Class
#End Region
