' Defines the tabs of a part-properties dialog for a Visio shape: each tab is read from XML into
' sections, rows and controls, and is then laid out as WinForms TableLayoutPanels.
' DsUcTabPageList.LoadFromXml builds the tab definitions, and CreateTabPageControls turns each one
' into controls according to its TabPageType. General tabs put each section in its own group box,
' while IoPoints tabs hand layout to the IO point table. DsUcTabPageComboBox then moves its value
' to and from the shape's "User.<control name>" cell, and a single "{Function:Parameters}" value
' can fill it from the document's device list instead. LoadFromXml must run before the controls
' are created, and CreateWinFormControl must run before the load and save calls.
Imports Aldenor.Types
Imports Aldenor.Windows
Imports Aldenor.Windows.Forms
Imports Aldenor.Xml
Imports Aldenor.Office


Imports Microsoft.Office.Interop.Visio
Imports System.Xml

Public Class DsUcTabPage

    Public Property Controller As DsUcController
    Public Property TabPageType As DsUcTabPageType
    'Name of tab page.  Must be same as tab page name in form
    Public Property TabName As String = String.Empty
    Public Property TabPageSections As New DsUcTabPageSectionList
    Public Property TabPagePoints As New DsUcPointList
    Public Property IoPointTable As New DsUcTabPageIoPointTable
    Public Property EnablerValueID As String = String.Empty
    'NON-XML-FIELD VARIABLES
    Public Property XpModuleManager As DsUcTabPageXpModuleManager

    ''' <summary>
    ''' Reads EnablerValueID, which falls back to empty, and lets IoPointTable read from the same
    ''' element. It then loads the Sections and Points children only when they exist, so a missing
    ''' child leaves that list as it was. The list loader can call this again on a page that already
    ''' exists.
    ''' </summary>
    Public Overridable Sub LoadFromXml(ByVal xmlTabPage As XmlElement, _
        ByVal controller As DsUcController)
        Me.Controller = controller
        Me.EnablerValueID = SwXml.GetAttributeString(xmlTabPage, "EnablerValueID", String.Empty)
        Me.IoPointTable.LoadFromXml(xmlTabPage, controller)
        'sections
        Dim xmlTabPageSections As XmlElement = SwXml.FindChildElementByName(xmlTabPage, "Sections", False)
        If xmlTabPageSections IsNot Nothing Then
            Me.TabPageSections.LoadFromXml(xmlTabPageSections, controller)
        End If
        'Points
        Dim xmlTabPagePoints As XmlElement = SwXml.FindChildElementByName(xmlTabPage, "Points", False)
        If xmlTabPagePoints IsNot Nothing Then
            Me.TabPagePoints.LoadFromXml(xmlTabPagePoints, controller)
        End If
    End Sub

    Public Sub CreateTabPageControls(ByVal tp As TabPage, _
        ByVal boolShowCellBorders As Boolean)


        ' The panel is inset 6 pixels on every side, which is why 12 comes off the width and
        ' height. It is anchored on all four sides so it resizes with the tab page.
        Dim panel As New TableLayoutPanel
        panel.Location = New Point(6, 6)
        panel.Size = New Size(tp.Width - 12, tp.Height - 12)
        panel.Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top, AnchorStyles)

        If boolShowCellBorders Then panel.CellBorderStyle = TableLayoutPanelCellBorderStyle.Single
        tp.Controls.Add(panel)

        'Add controls
        Select Case Me.TabPageType
            ' Any type other than General or IoPoints falls through, and the tab keeps only the
            ' empty panel.
            Case DsUcTabPageType.General
                Me.CreateGeneralTabPageControls(tp, panel, boolShowCellBorders)

            Case DsUcTabPageType.IoPoints
                Me.IoPointTable.CreateIoPointsTabPageControls(tp, panel, boolShowCellBorders)

        End Select
    End Sub

    Public Sub CreateGeneralTabPageControls(ByVal tp As TabPage, ByVal panelLayout As TableLayoutPanel, _
        ByVal boolShowCellBorders As Boolean)
        'Each section gets one group box in a row of the layout panel,
        'holding an inner table layout panel with the section's controls.


        For i As Integer = 0 To Me.TabPageSections.Count - 1
            ' Section i goes into column 0, row i of the outer panel, so the sections stack in
            ' list order.
            Dim section As DsUcTabPageSection = Me.TabPageSections.Item(i)
            Dim gbox As New DsUcTabPageGroupBox(section.ID, String.Empty, _
            section.SectionTitle, DockStyle.Top)
            panelLayout.Controls.Add(gbox.Control, 0, i)

            'Add a table layout panel as the inner table in the group box.
            Dim panelInner As New TableLayoutPanel
            panelInner.Height = 10
            If boolShowCellBorders Then panelInner.CellBorderStyle = TableLayoutPanelCellBorderStyle.Single
            gbox.Control.Controls.Add(panelInner)

            ' A section that has IO point rows is laid out by its IO point table instead of by its
            ' rows and controls; it never gets both.
            If section.IoPointTable.TabPageRowPoints.Count > 0 Then
                section.IoPointTable.CreateIoPointsTabPageControls(tp, panelInner, boolShowCellBorders)
            Else
                'Add the appropriate controls as needed.
                Me.CreateGeneralPageControls(panelInner, section)
            End If

            'Xp page modules
            Select Case section.SectionType
                Case DsUcTabPageSectionType.xpModules
                    ' Only one manager is kept per tab page. If several sections have the
                    ' xpModules type, the last one processed replaces the earlier ones.
                    Me.XpModuleManager = New DsUcTabPageXpModuleManager(Me, section)
            End Select

            ' The order matters here. AutoSize is turned on after the content is added, so Height
            ' reflects that content. The group box is then sized from it, plus 12 pixels. Docking
            ' to Fill comes last, because a filled control takes its size from its parent.
            panelInner.AutoSize = True
            gbox.Control.Height = panelInner.Height + 12
            panelInner.Dock = DockStyle.Fill
        Next

    End Sub

    ''' <summary>
    ''' Places each row's controls from left to right at column x, row y, and keeps maxCol as the
    ''' widest row's column count. A single-column control makes column x Absolute and widens it to
    ''' at least the control's width plus 10. For example, rows holding controls 80 and 120 wide,
    ''' then 100 wide, give column widths of 110 and 130. A spanning control instead advances x by
    ''' its ColumnSpan.
    ''' </summary>
    Private Sub CreateGeneralPageControls(ByVal panelInner As TableLayoutPanel, ByVal section As DsUcTabPageSection)
        'Add the appropriate controls as needed.
        Dim maxCol As Integer = 0
        Dim enablerControls As New DsUcTabPageControlList
        Dim colWidth As Integer = 0
        For y As Integer = 0 To section.Rows.Count - 1
            Dim row As DsUcTabPageSectionRow = section.Rows.Item(y)
            Dim x As Integer = 0
            For j As Integer = 0 To row.Controls.Count - 1
                Dim dsControl As DsUcTabPageControl = row.Controls.Item(j)
                Dim c As Control = dsControl.CreateWinFormControl
                colWidth = c.Width
                panelInner.Controls.Add(c, x, y)
                If dsControl.ColumnSpan > 1 Then
                    panelInner.SetColumnSpan(c, dsControl.ColumnSpan)
                    x += dsControl.ColumnSpan
                Else
                    Dim colstyle As ColumnStyle
                    If panelInner.ColumnStyles.Count > x Then
                        colstyle = panelInner.ColumnStyles.Item(x)
                        panelInner.ColumnStyles(x).SizeType = SizeType.Absolute
                    Else
                        colstyle = New ColumnStyle
                        colstyle.SizeType = SizeType.Absolute
                        panelInner.ColumnStyles.Add(colstyle)
                    End If

                    ' Math.Max only ever widens a column, so the widest control in that column
                    ' across all rows decides its width.
                    colstyle.Width = Math.Max(colstyle.Width, colWidth + 10)
                    x += 1
                End If


                'Enablers:
                'Add enabler ids and comboboxes
                If row.EnablerID <> String.Empty Then
                    dsControl.EnablerIds.Add(row.EnablerID)
                End If

                If section.EnablerID <> String.Empty Then
                    dsControl.EnablerIds.Add(section.EnablerID)
                End If

                If row.EnablerCombo <> String.Empty Then
                    dsControl.EnablerCombos.Add(row.EnablerCombo)
                End If
                If section.EnablerCombo <> String.Empty Then
                    dsControl.EnablerCombos.Add(section.EnablerCombo)
                End If

                ' Every control in the section is gathered into one list so that the enabler
                ' events can be wired together once the layout is finished.
                enablerControls.Add(dsControl)
            Next

            maxCol = Math.Max(maxCol, x)
        Next

        'Add a row of empty labels below the last row
        panelInner.ColumnCount = maxCol
        For x As Integer = 0 To maxCol - 1
            Dim lbl As New Label
            panelInner.Controls.Add(lbl, x, section.Rows.Count)
        Next

        ' This runs only after every control in the section has been created and collected, so
        ' each enabler can find its targets.
        enablerControls.CreateCheckboxEnablerEvents(Nothing, 0)
        enablerControls.CreateComboboxEnablerEvents(Nothing, 0)
    End Sub

End Class

Public Class DsUcTabPageList : Inherits List(Of DsUcTabPage)

    ''' <summary>
    ''' Compares the names after lowering both, so the match ignores case. The first match in list
    ''' order is returned, or Nothing if there is none.
    ''' </summary>
    Public Function FindTabPageByName(ByVal strTabPageName As String) As DsUcTabPage
        For Each tabPage As DsUcTabPage In Me
            If tabPage.TabName.ToLower = strTabPageName.ToLower Then
                Return tabPage
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' A Nothing element is ignored. Each TabPage child whose Type is missing or Unknown is
    ''' skipped.
    ''' </summary>
    Public Sub LoadFromXml(ByVal xmlTabPages As XmlElement, ByVal controller As DsUcController)
        If xmlTabPages Is Nothing Then Exit Sub
        For Each xmlTabPage As XmlElement In _
            SwXml.FindChildElementsByName(xmlTabPages, "TabPage")

            Dim intInsertIndex As Integer
            Dim tabPageType As DsUcTabPageType = _
                SwXml.GetAttributeEnum(xmlTabPage, "Type", DsUcTabPageType.Unknown)
            Dim tabPage As DsUcTabPage
            intInsertIndex = SwXml.GetAttributeInteger(xmlTabPage, "InsertIndex", -1)

            If tabPageType = DsUcTabPageType.Unknown Then Continue For
            tabPage = New DsUcTabPage
            tabPage.TabPageType = tabPageType
            tabPage.TabName = SwXml.GetAttributeString(xmlTabPage, "TabName", "")
            ' The duplicate check searches controller.TabPages, not this list. A name that is
            ' already known causes LoadFromXml to run again on the existing page, which keeps its
            ' own TabPageType, and the new object is dropped.
            Dim repTabPage As DsUcTabPage = controller.TabPages.FindTabPageByName(tabPage.TabName)
            If repTabPage Is Nothing Then
                tabPage.LoadFromXml(xmlTabPage, controller)
                ' New pages go in at InsertIndex when it is 0 or more, and are otherwise appended.
                ' List.Insert throws if the index is greater than Count.
                If intInsertIndex > -1 Then
                    Me.Insert(intInsertIndex, tabPage)
                Else
                    Me.Add(tabPage)
                End If
            Else
                tabPage = repTabPage
                tabPage.LoadFromXml(xmlTabPage, controller)
            End If

        Next
    End Sub


End Class

Public Class DsUcTabPageEnablerComboboxInfo

    ''' <summary>
    ''' Parses text of the form "ID:value;value". For example, "Mode:Auto;Manual;" gives ID "Mode"
    ''' and the values Auto and Manual, because empty entries are dropped.
    ''' </summary>
    Public Sub New(ByVal strEnablerCombo As String)
        MyBase.New()
        Me.EnablerComboID = SwString.StrLeftBeforeString(strEnablerCombo, ":", "")
        Me.EnablerComboValues.AddRange(SwString.StrRightAfterString(strEnablerCombo, ":", "").Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries))

    End Sub

    Public Property EnablerComboID As String = String.Empty
    Public Property EnablerComboValues As New List(Of String)
    Public Property Combobox As ComboBox

    ''' <summary>
    ''' True when the selected item's text is one of EnablerComboValues. List.Contains matches
    ''' case-sensitively. Combobox must be assigned first.
    ''' </summary>
    Public Function ComboboxMatchesValue() As Boolean
        Dim tmpStr As String = SwComboBox.GetSelectedItemAsString(Me.Combobox, "")
        Return Me.EnablerComboValues.Contains(tmpStr)
    End Function

End Class

Public Class DsUcTabPageComboBox : Inherits DsUcTabPageControl
    'Determine how to populate.
    'Manual populate: values separated by ";"
    'Populate from function: "{Function:Parameters}"

    Public Property DropDownStyle As ComboBoxStyle = ComboBoxStyle.DropDownList
    ''' <summary>
    ''' Holds either the literal items, or one entry in braces that names a populate function (see
    ''' PopulateFunction).
    ''' </summary>
    Public Property Values As New List(Of String)

    Public Property ComboBox() As ComboBox
        Get
            Return CType(Me.Control, ComboBox)
        End Get
        Set(ByVal value As ComboBox)
            Me.Control = value
        End Set
    End Property


    Public Overrides Sub LoadFromXml(ByVal xmlControl As System.Xml.XmlElement)
        MyBase.LoadFromXml(xmlControl)
        Me.DropDownStyle = SwXml.GetAttributeEnum(xmlControl, "DropDownStyle", ComboBoxStyle.DropDownList)
        ' Values are split on ";" and empty entries are kept. Existing values are replaced only
        ' when the attribute is present and non-empty.
        Dim vals As String = SwXml.GetAttributeString(xmlControl, "Values", "")
        If vals <> String.Empty Then
            Dim arr() As String = vals.Split(";"c)
            If arr.Length > 0 Then
                Me.Values.Clear()
                Me.Values.AddRange(arr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' With no populate function, the width becomes the widest measured item plus 20. Measured
    ''' widths of 57.6 and 90.2 round to 58 and 90, so the result is 110. Any configured Width
    ''' greater than 0 overrides the measured width.
    ''' </summary>
    Public Overrides Function CreateWinFormControl() As System.Windows.Forms.Control
        Dim cbx As New ComboBox
        cbx.Name = Me.Name
        cbx.Text = Me.Text
        cbx.Anchor = Me.Anchor
        cbx.Height = 25
        cbx.DropDownStyle = Me.DropDownStyle

        If Me.PopulateFunction = String.Empty Then
            cbx.Width = 0
            Dim g As Graphics = cbx.CreateGraphics
            For Each s As String In Me.Values
                cbx.Items.Add(s)
                Dim w As Integer = CInt(g.MeasureString(s, cbx.Font).Width) + 20
                If cbx.Width < w Then cbx.Width = w
            Next
            g.Dispose()
        End If
        If Me.Width > 0 Then
            cbx.Width = Me.Width
        Else
            'Autosize: keep measured width
        End If
        'Don't add it to a panel, use it as the control parameter
        'in load and save.
        Me.Control = cbx
        Return cbx
    End Function

    ''' <summary>
    ''' Chooses the load path from PopulateFunction; the value is kept in the shape cell
    ''' "User.&lt;control name&gt;".
    ''' </summary>
    Public Overrides Sub LoadFormValueFromShape(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal ctrl As System.Windows.Forms.Control, ByVal boolUseInitializerValues As Boolean)
        Dim cbx As ComboBox = CType(ctrl, ComboBox)
        Select Case Me.PopulateFunction
            Case "DeviceList"
                'Purpose of this function:
                'Load Vsd Shape String value from shp and dump into combobox.
                Me.PopulateWithDeviceList(cbx, shp)
                ' DropDown style lets the user type a device that is not in the list, and lets the
                ' stored text be shown even when it matches no item.
                cbx.DropDownStyle = ComboBoxStyle.DropDown
                SwComboBox.SetText(cbx, SwVisioShape.GetCellStringValue(shp, "User." & ctrl.Name))
            Case "xPound"
                Me.ComboBox = cbx
                ' The cast requires the combobox's parent form to be a
                ' frmDsPartPropertiesController. Registering the combobox there lets the form
                ' refill it later through UpdateForXPounds.
                Dim frm As frmDsPartPropertiesController = CType(SwForm.FindParentForm(cbx), frmDsPartPropertiesController)
                frm.XPoundComboboxes.Add(Me)
                cbx.DropDownStyle = ComboBoxStyle.DropDown
                'Populate with the devices on the bus of this controller.
                Me.PopulateForXPounds(cbx, shp, SwVisioShape.GetCellStringValue(shp, "User." & ctrl.Name))
            Case "xPModules"
                'Nothing to load here.
            Case Else
                SwComboBox.SetText(cbx, SwVisioShape.GetCellStringValue(shp, "User." & ctrl.Name))
        End Select
        ' After a device-list fill the first item is the empty entry, so an unmatched shape value
        ' ends up showing a blank selection.
        If cbx.SelectedIndex = -1 AndAlso cbx.Items.Count > 0 Then
            cbx.SelectedIndex = 0 'If no item matches the shape value, default to first item in list.
        End If
    End Sub
    Public Overrides Sub SaveFormValueToShape(ByVal shp As Microsoft.Office.Interop.Visio.Shape, ByVal ctrl As System.Windows.Forms.Control, ByVal boolSetToAutoValue As Boolean, ByVal boolSetToDefaultValue As Boolean)
        Dim cbx As ComboBox = CType(ctrl, ComboBox)
        ' Random.Next excludes its upper bound, so the chosen index is always between 0 and
        ' Items.Count - 1. The seed comes from the current ticks.
        If boolSetToAutoValue AndAlso cbx.Items.Count > 0 Then
            'Set to a random item
            Dim rand As New Random(CInt(Now.Ticks Mod Integer.MaxValue))
            cbx.SelectedIndex = rand.Next(0, cbx.Items.Count)
        End If
        ' The control's Text is saved, not the selected item, so typed text in DropDown style is
        ' stored as it is.
        SwVisioShape.SetCellStringValue(shp, "User." & ctrl.Name, ctrl.Text)
    End Sub

    Public Function PopulateFunction() As String
        ' Returns a function name only when Values holds exactly one entry that starts with "{".
        ' For example, "{DeviceList:Infinet|BACnet[UseBac]}" gives "DeviceList". When there is no
        ' colon, the whole text inside the braces is passed as the fallback.
        If Me.Values.Count = 1 AndAlso Me.Values.Item(0).StartsWith("{") Then
            Dim strInsideCurlyBrackets As String = _
            SwString.StrFindInsideDelimiters(Me.Values.Item(0), "{", "}")
            Return SwString.StrLeftBeforeString(strInsideCurlyBrackets, ":", strInsideCurlyBrackets)
        Else
            Return String.Empty
        End If
    End Function

    Public Function PopulateFunctionParameters() As String
        ' Same check as PopulateFunction, but returns the text after the colon; the example there
        ' gives "Infinet|BACnet[UseBac]".
        If Me.Values.Count = 1 AndAlso Me.Values.Item(0).StartsWith("{") Then
            Dim strInsideCurlyBrackets As String = _
            SwString.StrFindInsideDelimiters(Me.Values.Item(0), "{", "}")
            Return SwString.StrRightAfterString(strInsideCurlyBrackets, ":", "")
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Each "|" part names a DsUcBusFlags value. A "[cell]" suffix makes that bus count only when
    ''' the shape's boolean "User.cell" is true. Names that cannot be parsed add None.
    ''' </summary>
    Private Sub PopulateWithDeviceList(ByVal cbx As ComboBox, ByVal shp As Shape)
        'Get String function params
        Dim strPopulateParams As String = Me.PopulateFunctionParameters
        Dim strBusTypes() As String = strPopulateParams.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
        Dim busFlags As DsUcBusFlags = DsUcBusFlags.None
        For Each strBusType As String In strBusTypes
            Dim booleanCellName As String
            If strBusType.Contains("[") Then
                'Must check for boolean cell first
                booleanCellName = SwString.StrFindInsideDelimiters(strBusType, "[", "]")
                strBusType = SwString.StrLeftBeforeString(strBusType, "[", "")
                If SwVisioShape.GetCellBooleanValue(shp, "User." & booleanCellName) = False Then
                    'Bus type not enabled for this shape.
                    Continue For
                End If
            End If
            busFlags = busFlags Or SwEnum.Parse(Of DsUcBusFlags)(strBusType, DsUcBusFlags.None)
        Next
        'Get port into which we plug. That device is not in the list.
        'Load control type list from vsd file
        Dim ctrlTypeList As DsVsdDeviceCollection = DsVsdDeviceCollection.LoadFromDocumentSheet(shp.Document)
        Dim strPortNumber As String = SwVisioShape.GetCellStringValue(shp, "Prop.P11")
        Dim strArr As New List(Of String)
        'Filter by port number
        For Each ctrlType As DsVsdDevice In ctrlTypeList
            ' The device whose name matches the shape's "Prop.P11" value, compared without case,
            ' is left out. Any other device is kept if its DeviceType shares at least one bit with
            ' the collected bus flags.
            If ctrlType.Device.ToLower = strPortNumber.ToLower Then
                'This is the port we are plugging into. Do not include as an option.
            ElseIf (ctrlType.DeviceType And busFlags) > 0 Then
                strArr.Add(ctrlType.Device)
            End If
        Next
        strArr.Sort()
        'Add array to combobox
        cbx.Items.Clear()
        ' A leading empty entry lets the user choose no device; the remaining names are sorted.
        cbx.Items.Add(String.Empty)
        cbx.Items.AddRange(strArr.ToArray)
    End Sub


    Private Sub PopulateForXPounds(ByVal cbx As ComboBox, ByVal shp As Shape, ByVal strCurrentValue As String)
        'Get String function params
        Dim strPopulateParams As String = Me.PopulateFunctionParameters
        'Load control type list from vsd file
        Dim ctrlTypeList As DsVsdDeviceCollection = DsVsdDeviceCollection.LoadFromDocumentSheet(shp.Document)
        Dim strPortNumber As String = SwVisioShape.GetCellStringValue(shp, "Prop.P11")
        Dim strShpPartNumber As String = SwVisioShape.GetCellStringValue(shp, "Prop.InFormPartNumber")
        'Ugly hackish way to detect whether this is BACnet or not.
        'May need to find other more robust way, or give it a field.
        Dim busFlags As DsUcBusFlags = DsUcBusFlags.Infinet
        ' String.Contains is case-sensitive, so only a lowercase "b" in the part number selects
        ' BACnet; every other part number gets Infinet.
        If strShpPartNumber.Contains("b") Then
            busFlags = DsUcBusFlags.BACnet
        End If

        Dim strArr As New List(Of String)
        'Filter by port number
        For Each ctrlType As DsVsdDevice In ctrlTypeList
            If ctrlType.Device.ToLower = strPortNumber.ToLower Then
                'This is the port we are plugging into. Do not include as an option.
            ElseIf (ctrlType.DeviceType And busFlags) > 0 Then
                strArr.Add(ctrlType.Device)
            End If
        Next

        strArr.Sort()
        'Add array to combobox
        cbx.Items.Clear()
        cbx.Items.Add(String.Empty)
        cbx.Items.AddRange(strArr.ToArray)
        ' The current value is kept only if it is still offered. Otherwise the selection is
        ' cleared, and the load method's fallback then picks the empty first entry.
        If cbx.Items.Contains(strCurrentValue) Then
            SwComboBox.SetSelectedStringValue(cbx, strCurrentValue)
        Else
            cbx.SelectedIndex = -1
        End If

    End Sub


    Public Sub UpdateForXPounds(ByVal shp As Shape)
        ' Refills from the combobox stored in Control and keeps its current text, so that choice
        ' survives the refill whenever it is still in the list.
        Me.PopulateForXPounds(ComboBox, shp, ComboBox.Text)
    End Sub

    Private Sub PopulateWithXpIoModuleList(ByVal cbx As ComboBox, ByVal shp As Shape, ByVal intIoModuleNumber As Integer)
        'Load control type list from vsd file
        Dim ctrlTypeList As DsVsdDeviceCollection = DsVsdDeviceCollection.LoadFromDocumentSheet(shp.Document)
        Dim strPortNumber As String = SwVisioShape.GetCellStringValue(shp, "Prop.P11")
    End Sub

End Class
