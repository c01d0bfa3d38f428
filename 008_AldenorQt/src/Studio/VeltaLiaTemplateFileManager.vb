' Chooses which template file each kind of document uses on this workstation. Choices are stored
' in the "Templates" section of the studio's INI file, under the enum member's name. An
' "OverrideCompany" flag decides whether the stored choice or the company default applies. The
' override controls are set up first, and their two results are then passed to
' LoadTemplateCombobox for each type.
Imports Aldenor.IO

' Which template file the Designer Suite uses for each kind of document, chosen per workstation.

Public Enum VeltaLiaTemplateFileType
    ''' <summary>
    ''' Member names serve as INI keys through ToString, so renaming a member loses its saved
    ''' choice.
    ''' </summary>
    DsVisioDrawings = 1
    DsToc = 2
    DsValveSchedule = 3
    DsDamperSchedule = 4
    DsAirFlowSchedule = 5
    DsValveLegend = 6
    DsDetailsDrawing = 7
End Enum

Public Class VeltaLiaTemplateFileManager
    Private Const SECTION As String = "Templates"
    Private Const COMPANY_DEFAULT As String = "(Company Default)"

    Public Shared ReadOnly Property WorkstationTemplateSettingsIniFile As SwIniFile
        Get
            ' Each access builds a new SwIniFile object for the workstation settings file.
            Return New SwIniFile(VeltaLiaGlobals.Current.ConfigPath(True) & "Template Settings.ini")
        End Get
    End Property

    Public Shared Sub SetTemplateIniFileEntry(ini As SwIniFile, strKey As String, strValue As String)
        ini.WriteEntry(SECTION, strKey, strValue)
    End Sub

    ''' <summary>The company templates apply unless this workstation overrides them.</summary>
    Public Shared Sub InitializeTemplateOverrideControls(chkOverride As CheckBox, lblDefault As Label, ByRef boolIsCompanyOverriden As Boolean, ByRef boolEnable As Boolean)
        ' No entry means no override.
        boolIsCompanyOverriden = VeltaLiaGlobals.Current.IniFile.ReadBoolean(SECTION, "OverrideCompany", False)
        boolEnable = boolIsCompanyOverriden
        chkOverride.Checked = boolIsCompanyOverriden
        lblDefault.Visible = Not boolIsCompanyOverriden
    End Sub

    ''' <summary>Item 0 is empty, item 1 the company default, then the custom template files.</summary>
    Public Shared Sub LoadTemplateCombobox(cbx As ComboBox, intType As VeltaLiaTemplateFileType, boolIsCompanyOverriden As Boolean, boolEnable As Boolean)
        cbx.Items.Clear()
        cbx.Items.Add("")
        cbx.Items.Add(COMPANY_DEFAULT)
        For Each strFile As String In SwDirectory.DirectoryGetFilesAsList(VeltaLiaGlobals.Current.CustomTemplatesPath(True), "", "")
            cbx.Items.Add(Global.System.IO.Path.GetFileName(strFile))
        Next
        Dim strSaved As String = VeltaLiaGlobals.Current.IniFile.ReadEntry(SECTION, intType.ToString, COMPANY_DEFAULT)
        ' Without an override, or when the saved file is no longer in the custom folder, the
        ' company default is chosen. Example: a saved "Old.vsd" that has been deleted shows
        ' "(Company Default)".
        If Not boolIsCompanyOverriden OrElse Not cbx.Items.Contains(strSaved) Then strSaved = COMPANY_DEFAULT
        cbx.SelectedItem = strSaved
        cbx.Enabled = boolEnable
    End Sub

    Public Shared Sub SaveTemplateCombobox(cbx As ComboBox, intType As VeltaLiaTemplateFileType)
        ' Nothing selected is stored as an empty string.
        SetTemplateIniFileEntry(VeltaLiaGlobals.Current.IniFile, intType.ToString, If(cbx.SelectedItem, "").ToString)
    End Sub
End Class
