''' <summary>
''' Settings dialog for the valve sizer, which the caller must set up through Initialize before
''' showing it. In stand-alone mode, Initialize reads a discount multiplier from the parts database
''' and shows it as a percentage, and loads the valve schedule template and the PDF folder from the
''' INI file. Otherwise it hides those controls, shrinks the form and relabels the preferred-parts
''' group as "Top Parts". OK writes the multiplier back only when it changed, reprices the cached
''' part tables and saves the paths, while Cancel saves nothing. Both buttons hide rather than close
''' the form, so the caller can still read DialogResult and the fields.
''' </summary>
Public Class frmValveOptions
    ' Private members
    Private mvarDsGlobals As DsGlobals
    Private mvarIniFile As Aldenor.IO.SwIniFile
    Private mvarApplicationTitle As String = "Valve Sizer"
    Private mvarPreferredPartsTextFile As String
    Private mvarStandAloneValveSizer As Boolean
    Private mvarEntryListMaster As frmDsPartFindValve.MergedFieldList
    Private mvarEntryListCurrent As frmDsPartFindValve.MergedFieldList
    ''' <summary>
    ''' Discount multiplier as a fraction (for example 0.42), read in Initialize and compared
    ''' against the edited value in btnOK_Click to decide whether the database needs updating.
    ''' </summary>
    Private mvarMultiplier As Double
    ' Public properties
    Public Property DsGlobals() As DsGlobals
        Get
            DsGlobals = mvarDsGlobals
        End Get
        Set(ByVal Value As DsGlobals)
            mvarDsGlobals = Value
        End Set
    End Property
    Public Property IniFile() As Aldenor.IO.SwIniFile
        Get
            IniFile = mvarIniFile
        End Get
        Set(ByVal Value As Aldenor.IO.SwIniFile)
            mvarIniFile = Value
        End Set
    End Property
    Public Property ApplicationTitle() As String
        Get
            ApplicationTitle = mvarApplicationTitle
        End Get
        Set(ByVal Value As String)
            mvarApplicationTitle = Value
        End Set
    End Property
    Public Property PreferredPartsTextFile() As String
        Get
            PreferredPartsTextFile = mvarPreferredPartsTextFile
        End Get
        Set(ByVal Value As String)
            mvarPreferredPartsTextFile = Value
        End Set
    End Property
    Public Property StandAloneValveSizer() As Boolean
        Get
            StandAloneValveSizer = mvarStandAloneValveSizer
        End Get
        Set(ByVal Value As Boolean)
            mvarStandAloneValveSizer = Value
        End Set
    End Property
    Public Property EntryListMaster() As frmDsPartFindValve.MergedFieldList
        Get
            EntryListMaster = mvarEntryListMaster
        End Get
        Set(ByVal Value As frmDsPartFindValve.MergedFieldList)
            mvarEntryListMaster = Value
        End Set
    End Property
    ''' <summary>Returns the current list of entry fields for valve data.</summary>
    Public Property EntryListCurrent() As frmDsPartFindValve.MergedFieldList
        Get
            EntryListCurrent = mvarEntryListCurrent
        End Get
        Set(ByVal Value As frmDsPartFindValve.MergedFieldList)
            mvarEntryListCurrent = Value
        End Set
    End Property
    Public Property Multiplier() As Double
        Get
            Multiplier = mvarMultiplier
        End Get
        Set(ByVal Value As Double)
            mvarMultiplier = Value
        End Set
    End Property
    ''' <summary>Initialize the dialog with the current settings.</summary>
    Public Function Initialize( _
    ByVal listEntries As frmDsPartFindValve.MergedFieldList, _
    ByVal dsGlobals As DsGlobals, _
    ByVal iniFile As Aldenor.IO.SwIniFile, _
    ByVal strApplicationTitle As String, _
    ByVal strPreferredPartsTextFile As String, _
    ByVal boolStandAloneValveSizer As Boolean _
    ) As String
        '
        Dim strMessage As String = String.Empty
        '
        EntryListCurrent = listEntries
        ' Me is required because the parameters have the same names as the properties, and VB
        ' ignores case, so without Me each line would just assign the parameter to itself.
        Me.DsGlobals = dsGlobals
        Me.IniFile = iniFile
        Me.ApplicationTitle = strApplicationTitle
        Me.PreferredPartsTextFile = strPreferredPartsTextFile
        Me.StandAloneValveSizer = boolStandAloneValveSizer
        '
        If Me.StandAloneValveSizer Then
            '= Connect to the database
            Dim db As New Aldenor.Data.SwDbConnection(Me.DsGlobals.Application.PartsDatabasePath)
            '= Read the current price multiplier 
            Dim strQuery As String
            ' The WHERE clause picks one vendor and discount-code row, and the UPDATE in
            ' btnOK_Click uses the same condition, so the two must stay matched.
            strQuery = "SELECT DiscountMultiplier FROM DiscountMultipliers" & _
                " WHERE VendorID = 'INVS' AND DiscountCode = 'A'"
            ' Any database error is placed in strMessage, which Initialize returns to the caller
            ' instead of throwing.
            Me.Multiplier = db.ExecuteScalarDouble(strQuery, strMessage, 1)
            ' The up-down control shows a percentage and holds a Decimal, so 0.42 is shown as 42.
            Me.nudMultiplier.Value = CDec(Me.Multiplier * 100)
            '= Initialize the value schedule template FileNameBrowse control
            Me.fnbValveSchedule.FileName = Me.IniFile.ReadEntry("templates", "ValveWizard", "", False)
            '= Set the PDF directory
            Me.fnbPdfPath.FolderName = Me.IniFile.ReadEntry("pdf", "LocalPath1", "", False)
            '= Modify the preferred parts controls text
            Me.lblPreferredParts.Text = "You can flag certain parts as ""preferred"", making them easier to find" & _
                " by checking the ""Show Only Preferred Parts"" checkbox."
            Me.grpPreferredParts.Text = "Preferred Parts List"
            Me.btnPreferredParts.Text = "Edit Preferred Parts List..."
        Else
            Me.lblPriceMultiplier.Visible = False
            Me.nudMultiplier.Visible = False
            Me.fnbPdfPath.Visible = False
            Me.fnbValveSchedule.Visible = False
            ' The form is shrunk to close the space left by the hidden multiplier and path
            ' controls.
            Me.Height = 316
            Me.Width = 483
            Me.lblPreferredParts.Text = "You can flag certain parts as ""Top Parts"", making them easier to find" & _
                " by checking the ""Show Only Top Parts"" checkbox."
            Me.grpPreferredParts.Text = "Top Parts List"
            Me.btnPreferredParts.Text = "Edit Top Parts List..."
        End If
        '
        '= Exit gracefully
        '
        Return strMessage
    End Function
    ''' <summary>Close the dialog, canceling the operation.</summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        '
        '= Set the DialogResult property
        '
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        '= Hide the dialog box
        '
        Me.Hide()
    End Sub
    ''' <summary>Save the options and close the dialog.</summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim db As Aldenor.Data.SwDbConnection
        Dim strMessage As String = String.Empty
        Dim strQuery As String
        Dim sec As String
        Dim key As String
        Dim value As String
        Dim folderNameBrowser As Aldenor.IO.FolderNameBrowser
        Dim fileNameBrowser As Aldenor.IO.FileNameBrowser
        '
        '=Enable the HourGlass cursor
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' DoEvents lets the wait cursor appear before the database work starts.
        System.Windows.Forms.Application.DoEvents()
        '
        If Me.StandAloneValveSizer Then
            '= Update database
            Dim newMultiplier As Double = nudMultiplier.Value / 100
            ' A small tolerance is used instead of equality, because converting through the
            ' percentage and Decimal can change the last bits of the number even when the user
            ' changed nothing.
            If Math.Abs(newMultiplier - Me.Multiplier) > 0.0000001 Then
                '= connect to database
                db = New Aldenor.Data.SwDbConnection(Me.DsGlobals.Application.PartsDatabasePath)
                ' The invariant culture makes sure the SQL always gets a period as the decimal
                ' separator, for example "0.42" rather than "0,42" on locales that use a comma.
                strQuery = "UPDATE DiscountMultipliers SET DiscountMultiplier = " & newMultiplier.ToString(System.Globalization.CultureInfo.InvariantCulture) & _
                    " WHERE VendorID = 'INVS' AND DiscountCode = 'A'"
                db.ExecuteNonQuery(strQuery, strMessage)
                ' If the update fails, the cursor is restored and the error is shown, and the
                ' dialog stays open with nothing else saved, including the INI entries and the
                ' cached prices.
                If strMessage <> String.Empty Then
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    System.Windows.Forms.MessageBox.Show(strMessage, Me.ApplicationTitle)
                    Return
                End If
                '= Update multipliers in data tables
                UpdateDataTableMultiplier(Me.DsGlobals.Application.PartsDb.GetDataTableFromCache("ValveAssemblies"), newMultiplier)
                UpdateDataTableMultiplier(Me.DsGlobals.Application.PartsDb.GetDataTableFromCache("ValveBodies"), newMultiplier)
                UpdateDataTableMultiplier(Me.DsGlobals.Application.PartsDb.GetDataTableFromCache("Actuators"), newMultiplier)
            End If
            '= Update INI file
            sec = "Main"
            key = "DiscountMultiplier"
            value = newMultiplier.ToString
            ' This entry is written every time OK is pressed in stand-alone mode, even when the
            ' database update was skipped because the value did not change.
            Me.IniFile.WriteEntry(sec, key, value)
            '= Set PDF directory and valve schedule template
            sec = "pdf"
            key = "LocalPath1"
            With fnbPdfPath
                folderNameBrowser = fnbPdfPath
                value = folderNameBrowser.FolderName
                ' Section "pdf" and key "LocalPath1" are the same entry that Initialize reads, so
                ' the chosen folder is shown again the next time the dialog opens.
                Me.IniFile.WriteEntry(sec, key, value)
                folderNameBrowser.FolderName = value
            End With
            key = "ValveWizard"
            With fnbValveSchedule
                fileNameBrowser = fnbValveSchedule
                value = fileNameBrowser.FileName
                ' The template is saved through the application object, under the same key name
                ' that Initialize reads from the "templates" section.
                Me.DsGlobals.Application.SetTemplateFileName(key, value)
                fileNameBrowser.FileName = value
            End With
        End If
        '
        '=Disable the HourGlass cursor
        Me.Cursor = System.Windows.Forms.Cursors.Default
        System.Windows.Forms.Application.DoEvents()
        '
        '= Set the DialogResult property
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        '
        '= Hide the dialog box
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Sets each row's VendorPrice to MfgListPrice times the multiplier, so a list price of 200
    ''' with 0.42 becomes 84. The method does nothing if the table is missing or lacks either
    ''' column, and rows with a null list price keep their current vendor price.
    ''' </summary>
    Private Sub UpdateDataTableMultiplier(ByVal dt As DataTable, ByVal dblMultiplier As Double)
        If dt Is Nothing Then
            Return
        End If
        ' IndexOf returns -1 when a column is absent, and the check below relies on that.
        Dim indexMfgListPrice As Integer = dt.Columns.IndexOf("MfgListPrice")
        Dim indexVdrPrice As Integer = dt.Columns.IndexOf("VendorPrice")
        If indexMfgListPrice = -1 OrElse indexVdrPrice = -1 Then
            Return
        End If
        Dim row As DataRow
        For Each row In dt.Rows
            If Not IsDBNull(row.Item(indexMfgListPrice)) Then
                ' CDbl is needed because row items are typed as Object.
                row.Item(indexVdrPrice) = CDbl(row.Item(indexMfgListPrice)) * dblMultiplier
            End If
        Next row
    End Sub
    ''' <summary>Show a form to edit the column display order.</summary>
    Private Sub btnColumnOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColumnOrder.Click
        Aldenor.Windows.Forms.SwForm.HourglassOn(Me)
        '
        '= instantiate the form
        Dim form As New frmValveOptionsColumnOrder
        ' The child form receives this dialog and the current entry list rather than the master
        ' list.
        form.Initialize(Me, Me.EntryListCurrent)
        '
        '= Display the form
        Aldenor.Windows.Forms.SwForm.HourglassOn(Me)
        form.ShowDialog()
        ' ShowDialog does not dispose the form when it closes, so the form is disposed here.
        form.Dispose()
        '
        '= exit gracefully
        Aldenor.Windows.Forms.SwForm.HourglassOff(Me)
    End Sub
    ''' <summary>Show a form to edit the preferred list.</summary>
    Private Sub btnPreferredParts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreferredParts.Click
        Aldenor.Windows.Forms.SwForm.HourglassOn(Me)
        '
        '= instantiate the form
        Dim form As New frmValveOptionsPreferredParts
        ' Initialize reports failure as a non-empty message instead of throwing.
        Dim strError As String = form.Initialize(Me)
        ' A load error is shown in place of the dialog, whose tables did not all load.
        If strError <> String.Empty Then MessageBox.Show(strError, Me.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        '
        '= Display the form
        Aldenor.Windows.Forms.SwForm.HourglassOn(Me)
        ' When loading failed, the child form is never shown, but it is still disposed on the next
        ' line.
        If strError = String.Empty Then form.ShowDialog()
        form.Dispose()
        '
        '= exit gracefully
        Aldenor.Windows.Forms.SwForm.HourglassOff(Me)
    End Sub
End Class
