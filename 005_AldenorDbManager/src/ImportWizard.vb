' Gives the import wizard dialogs one shared context: the target database file, the settings file
' and section, the application title and icon, and the program folder, each held in a plain
' property that the constructor fills. ShowImportWizardDialog and ShowImportWizardSetDialog each
' create a new form, pass this instance to the form's Initialize, show the form modally and then
' dispose of it. The query library in QLib is loaded on the first read and kept for the life of
' the instance. Shared helpers describe the actions: ActionListByGroup groups them for display,
' GetFieldList gives each action's target class and ordered fields with their key flags, and
' MergeFieldLists lays saved field choices over a fresh list from GetFieldList. ActionTypeToString
' and ActionTypeFromString turn actions into text and back, and the dialog sizing helpers keep
' each form's width and height in the settings file under the form's type name.
Option Strict On
Option Explicit On


Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.DbManager.Database
Imports Aldenor.Logging

''' <summary>
''' Entry point for the import wizard. It holds the database file, settings file and section
''' that the dialogs work against, builds the field list for each action, and loads the shared
''' query library on first use. Every setting is a plain property filled by the constructor and
''' can be replaced afterwards.
''' </summary>
Public Class ImportWizard

    ''' <summary>
    ''' Stays Nothing until QLib loads a library. A failed load leaves it Nothing, so the next
    ''' read tries again.
    ''' </summary>
    Private mvarQLib As QLibrary
    ''' <summary>
    ''' Backing fields for the properties below. The constructor fills the icon, title, program
    ''' path, database file, settings file and section through their properties. It does not set the
    ''' form field or the callback field. No setter checks its value for Nothing.
    ''' </summary>
    Private mvarApplicationIcon As System.Drawing.Icon
    Private mvarApplicationTitle As String
    ''' <summary>
    ''' Read in this class only by DbManagerTemplatePath, which appends "Templates" to it with no
    ''' separator added.
    ''' </summary>
    Private mvarDbManagerPath As String
    ''' <summary>
    ''' Read in this class only by QLib, and only on the load that succeeds, where it opens the
    ''' connection used for the property value table.
    ''' </summary>
    Private mvarCurrentDatabaseFile As String
    ''' <summary>
    ''' The settings store used by both dialog sizing helpers. They dereference it inside a With
    ''' block without a check, so it must be set before any dialog is sized or saved.
    ''' </summary>
    Private mvarIniFile As Aldenor.IO.SwIniFile
    ''' <summary>
    ''' Every form's size entries go into this one section. Forms are told apart only by the
    ''' type-name prefix on each key, such as "frmImportWizardSet.Width".
    ''' </summary>
    Private mvarIniFileSection As String
    ''' <summary>
    ''' Changed only through ImportWizardForm. ShowImportWizardDialog keeps its form in a local
    ''' variable and never stores it here.
    ''' </summary>
    Private mvarImportWizardForm As frmImportWizard

    ' Pre-Import Validate Source Database Callback
    ' Callback signature should be Function(strDatabaseFileName as String) as String 
    ' Return string.Empty if validation succeeds.  Otherwise return error message.
    Public Delegate Function PreImportValidateSourceDatabaseCallbackDelegate(ByVal strDatabaseFileName As String) As String
    ''' <summary>
    ''' Nothing unless a caller assigns PreImportValidateSourceDatabaseCallback; this class
    ''' never sets it itself.
    ''' </summary>
    Private mvarPreImportValidateSourceDatabaseCallback As PreImportValidateSourceDatabaseCallbackDelegate


    ''' <summary>
    ''' Returns the actions offered under one group, in the order they are added. A group value
    ''' not listed here yields an empty list rather than an error.
    ''' </summary>
    Public Shared Function ActionListByGroup(ByVal intActionGroup As ImportWizardActionTypeGroup) As List(Of ImportWizardActionType)
        ' A new list is built on every call, so a caller can add to or reorder the result without
        ' changing what later calls return.
        Dim listImportWizardActionType As New List(Of ImportWizardActionType)

        ' Each group maps to a fixed sequence. For example, SystemTables yields six actions with
        ' the three Add actions before the three Update actions, and AdditionalActions yields just
        ' LoadLookupTable. None is not listed in any group, so this method never offers it.
        Select Case intActionGroup
            Case ImportWizardActionTypeGroup.AddingBasicParts
                listImportWizardActionType.Add(ImportWizardActionType.AddCompanies)
                listImportWizardActionType.Add(ImportWizardActionType.AddDiscountMultipliers)
                listImportWizardActionType.Add(ImportWizardActionType.AddNewParts)
                ' Both the plain and the extended part actions are offered. GetFieldList gives the
                ' extended variant the same 19 fields as the plain one plus 27 more, from
                ' PhysWidth through TA.
                listImportWizardActionType.Add(ImportWizardActionType.AddNewPartsExtended)
            ' Detail actions exist only as Add variants; no Update or Delete detail action is
            ' listed.
            Case ImportWizardActionTypeGroup.AddingComplexParts
                ' In GetFieldList these four map to the classes Database.Part.Sensor,
                ' Database.Part.Actuator, Database.Part.ValveBody and Database.Part.ValveAssembly.
                ' All four share the MfgID plus MfgPartNumber key.
                listImportWizardActionType.Add(ImportWizardActionType.AddSensorDetail)
                listImportWizardActionType.Add(ImportWizardActionType.AddActuatorDetail)
                listImportWizardActionType.Add(ImportWizardActionType.AddValveBodyDetail)
                listImportWizardActionType.Add(ImportWizardActionType.AddValveAssemblyDetail)
            ' DeleteExistingParts sits in this group, and ActionTypeIsUpdateOrDeleteAction
            ' treats it like the Update actions.
            Case ImportWizardActionTypeGroup.UpdatingParts
                ' Each of the first four Update actions here has its Add partner under
                ' AddingBasicParts. GetFieldList handles each Add and Update pair in one Case, so
                ' both give the same class, fields and key.
                listImportWizardActionType.Add(ImportWizardActionType.UpdateCompanies)
                listImportWizardActionType.Add(ImportWizardActionType.UpdateDiscountMultipliers)
                listImportWizardActionType.Add(ImportWizardActionType.UpdateExistingParts)
                listImportWizardActionType.Add(ImportWizardActionType.UpdateExistingPartsExtended)
                listImportWizardActionType.Add(ImportWizardActionType.DeleteExistingParts)
            Case ImportWizardActionTypeGroup.SystemTables
                ' Unlike the part actions, each system table action appears in this one group in
                ' both its Add and Update form.
                listImportWizardActionType.Add(ImportWizardActionType.AddPartItemCodes)
                listImportWizardActionType.Add(ImportWizardActionType.AddItemCodePoints)
                listImportWizardActionType.Add(ImportWizardActionType.AddItemCodePointTypes)
                listImportWizardActionType.Add(ImportWizardActionType.UpdatePartItemCodes)
                listImportWizardActionType.Add(ImportWizardActionType.UpdateItemCodePoints)
                listImportWizardActionType.Add(ImportWizardActionType.UpdateItemCodePointTypes)
            Case ImportWizardActionTypeGroup.WireTagParts
                ' Wire actions follow the same pattern as the system tables: both Add actions are
                ' listed, then both Update actions.
                listImportWizardActionType.Add(ImportWizardActionType.AddWireParts)
                listImportWizardActionType.Add(ImportWizardActionType.AddWireTypes)
                listImportWizardActionType.Add(ImportWizardActionType.UpdateWireParts)
                listImportWizardActionType.Add(ImportWizardActionType.UpdateWireTypes)
            Case ImportWizardActionTypeGroup.AdditionalActions
                ' LoadLookupTable has no Case in GetFieldList, so its field list comes back empty
                ' and the class name argument is left unchanged.
                listImportWizardActionType.Add(ImportWizardActionType.LoadLookupTable)
        End Select
        Return listImportWizardActionType
    End Function
    ''' <summary>
    ''' Only stores the arguments; nothing is opened or checked here. The database file is first
    ''' used when QLib is read.
    ''' </summary>
    Public Sub New(ByVal strApplicationTitle As String, ByVal iconApplicationIcon As System.Drawing.Icon, _
                   ByVal strCurrentDatabaseFile As String, ByVal iniFile As SwIniFile, _
                   ByVal strIniFileSection As String, ByVal strDbManagerPath As String)
        ' The constructor assigns through the public properties rather than the fields. IniFile,
        ' IniFileSection and DbManagerPath are Overridable, so a derived class's setters run here,
        ' during construction.
        Me.ApplicationTitle = strApplicationTitle
        Me.ApplicationIcon = iconApplicationIcon
        Me.CurrentDatabaseFile = strCurrentDatabaseFile
        Me.IniFile = iniFile
        Me.IniFileSection = strIniFileSection
        Me.DbManagerPath = strDbManagerPath
    End Sub
#Region " Imported Properties "

    ''' <summary>
    ''' Nothing in this class reads the icon or the title beyond their getters. They are kept for
    ''' whatever receives this instance.
    ''' </summary>
    Public Property ApplicationIcon() As System.Drawing.Icon
        Get
            Return mvarApplicationIcon
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            mvarApplicationIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' The message boxes in QLib use a fixed caption literal, not this title, so changing it does
    ''' not change their caption.
    ''' </summary>
    Public Property ApplicationTitle() As String
        Get
            Return mvarApplicationTitle
        End Get
        Set(ByVal Value As String)
            mvarApplicationTitle = Value
        End Set
    End Property
    ''' <summary>
    ''' Any string is accepted. Nothing checks that it names an existing file until QLib opens a
    ''' connection with it.
    ''' </summary>
    Public Property CurrentDatabaseFile() As String
        Get
            Return mvarCurrentDatabaseFile
        End Get
        Set(ByVal Value As String)
            mvarCurrentDatabaseFile = Value
        End Set
    End Property
    ''' <summary>
    ''' Overridable, like IniFileSection and DbManagerPath, so a subclass can supply the value some
    ''' other way. The helpers in this class always read these through the property, never through
    ''' the field, so such an override takes effect everywhere here.
    ''' </summary>
    Public Overridable Property IniFile() As SwIniFile
        Get
            Return mvarIniFile
        End Get
        Set(ByVal Value As SwIniFile)
            mvarIniFile = Value
        End Set
    End Property
    ''' <summary>
    ''' No default is applied. An empty or Nothing section is passed to the settings file as it
    ''' stands by both sizing helpers.
    ''' </summary>
    Public Overridable Property IniFileSection() As String
        Get
            Return mvarIniFileSection
        End Get
        Set(ByVal Value As String)
            mvarIniFileSection = Value
        End Set
    End Property
    Public Overridable Property DbManagerPath() As String
        Get
            Return mvarDbManagerPath
        End Get
        Set(ByVal Value As String)
            mvarDbManagerPath = Value
        End Set
    End Property
    ''' <summary>
    ''' DbManagerPath must end with a path separator, because "Templates" is appended directly:
    ''' "C:\DbMgr\" gives "C:\DbMgr\Templates\". If that folder is missing, the fallback under
    ''' common application data is returned without checking that it exists. Both results end in
    ''' a backslash.
    ''' </summary>
    Public Function DbManagerTemplatePath() As String
        ' With DbManagerPath empty or Nothing, this tests a relative Templates folder under
        ' the current directory.
        If System.IO.Directory.Exists(Me.DbManagerPath & "Templates") Then
            ' The result is worked out again on every call. Creating or removing the Templates
            ' folder while the program runs changes which path the next call returns.
            Return Me.DbManagerPath & "Templates\"
        Else
            ' Example: if the common data path is D:\Data\, the fallback is
            ' D:\Data\DbManager\Templates\. The folder is not created here.
            Return SwFile.ApplicationPath(SwFile.ApplicationPathType.CommonAppData) _
            & "DbManager\Templates\"
        End If
    End Function
    ''' <summary>
    ''' Loaded once on first read and then cached. If the library cannot be loaded, an error box
    ''' is shown and Nothing is returned, so callers must allow for Nothing. The next read then
    ''' retries and shows the box again. The property value table is read from
    ''' CurrentDatabaseFile as it stands at the first successful load. Changing
    ''' CurrentDatabaseFile afterwards does not reload it.
    ''' </summary>
    Public ReadOnly Property QLib() As QLibrary
        Get
            ' Everything in this block runs only while no library is cached. After a successful
            ' first read, later reads just return the field.
            If mvarQLib Is Nothing Then
                Dim strSearchPaths As String
                Dim strPropertyValueTableSql As String
                Dim strLoadError As String
                Dim strAppPath As String
                ' Both search folders derive from the common application data folder. Neither
                ' CurrentDatabaseFile nor DbManagerPath plays any part in finding the library
                ' file.
                strAppPath = SwFile.ApplicationPath(SwFile.ApplicationPathType.CommonAppData)

                ' Search order is the common application data folder first, then its System
                ' subfolder.
                strSearchPaths = strAppPath
                strSearchPaths = SwFile.PathListAddPath(strSearchPaths, strAppPath & "\System", False)

                ' Set to empty just before the load, so any text shown in the error box comes from
                ' this attempt and not from an earlier one.
                strLoadError = String.Empty
                ' The result picks the branch below: Nothing leads to the error box and a Nothing
                ' return, and anything else is cached and goes on to the property value table
                ' load.
                mvarQLib = ImportScript.LoadQLibrary(strSearchPaths, strLoadError)
                ' Reading this property can raise a modal message box, so it blocks until the
                ' user closes it.
                If mvarQLib Is Nothing Then
                    ' The error text is shown as it stands after the loader call, appended to a
                    ' fixed prefix. After the box closes, control falls through to the final
                    ' Return, which yields Nothing.
                    MessageBox.Show("Unable to load QLibrary XML file: " & strLoadError, _
                                    "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    ' The query name is fixed here and does not depend on any setting or on the
                    ' database file's name.
                    strPropertyValueTableSql = "SELECT * FROM qryPropertyValueIndex"

                    ' An empty string means success. A failure here is only a warning: the
                    ' library stays cached and is returned, and the table is not retried on
                    ' later reads.
                    strLoadError = mvarQLib.LoadPropertyValueTable(New SwDbConnection(Me.CurrentDatabaseFile), strPropertyValueTableSql, False)
                    ' The variable now holds only the table result, which replaces whatever the
                    ' library load left in it. Any non-empty text raises the warning, but the
                    ' cached library is kept either way.
                    If strLoadError <> String.Empty Then
                        MessageBox.Show("Unable to Load Property Value Table: " & strLoadError _
                            & "  Some detail may not be available.", _
                            "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If

            End If
            ' Returns the cached library, a freshly loaded one, or Nothing after a failed library
            ' load. A table warning alone never makes the result Nothing.
            Return mvarQLib
        End Get
    End Property

    ''' <summary>
    ''' The property only stores a reference. This class neither creates nor disposes the form held
    ''' here.
    ''' </summary>
    Public Overridable Property ImportWizardForm() As frmImportWizard
        Get
            Return Me.mvarImportWizardForm
        End Get
        Set(ByVal Value As frmImportWizard)
            mvarImportWizardForm = Value
        End Set
    End Property
    ''' <summary>
    ''' The delegate is only stored and returned; no code in this class invokes it. A handler that
    ''' follows the signature above gets the source database file name and returns error text.
    ''' </summary>
    Public Property PreImportValidateSourceDatabaseCallback() As PreImportValidateSourceDatabaseCallbackDelegate
        Get
            Return mvarPreImportValidateSourceDatabaseCallback
        End Get
        Set(ByVal Value As PreImportValidateSourceDatabaseCallbackDelegate)
            mvarPreImportValidateSourceDatabaseCallback = Value
        End Set
    End Property
#End Region
#Region " Dialog Positioning "

    ''' <summary>
    ''' Stores only the size, under keys built from the form's type name, such as
    ''' "frmImportWizard.Width" in IniFileSection. Every instance of one form class shares the
    ''' same entries. Returns the key prefix, such as "frmImportWizard.". IniFile must be set,
    ''' or the With block throws.
    ''' </summary>
    Public Function SaveDialogParametersToIni(ByVal frm As Form) As String
        ' Keys use the runtime type name, so a derived form saves under its own class name rather
        ' than its base class's. For example, a frmImportWizardSet writes frmImportWizardSet.Width
        ' and frmImportWizardSet.Height.
        Dim strFormName As String
        ' Type.Name is the short class name with no namespace, so two form classes with the same
        ' name in different namespaces would share entries.
        strFormName = frm.GetType.Name
        With Me.IniFile
            ' Both sizes are written as whole-number text, which LoadDialogParametersFromIni reads
            ' back with ReadInteger under the same keys.
            .WriteEntry(Me.IniFileSection, strFormName & ".Width", frm.Width.ToString)
            .WriteEntry(Me.IniFileSection, strFormName & ".Height", frm.Height.ToString)
        End With
        ' The return value is set by assigning to the function name rather than with Return.
        ' Because it is the last statement, the effect is the same.
        SaveDialogParametersToIni = strFormName & "."
    End Function
    ''' <summary>
    ''' Each size falls back to the form's current width or height when the entry is absent, so
    ''' the first run keeps the size the form already has. Position is never stored; the form is
    ''' always centred instead.
    ''' </summary>
    Public Function LoadDialogParametersFromIni(ByVal frm As Form) As String
        Dim strFormName As String
        ' The keys follow the same type-name rule as the save method, so a saved size is found
        ' again only while the form's class name is unchanged.
        strFormName = frm.GetType.Name
        With Me.IniFile
            ' Width is applied before Height. Each assignment resizes the form at once, and any
            ' minimum or maximum size set on the form can clamp the stored value.
            frm.Width = .ReadInteger(Me.IniFileSection, strFormName & ".Width", frm.Width)
            frm.Height = .ReadInteger(Me.IniFileSection, strFormName & ".Height", frm.Height)
        End With

        ' Centre only after resizing, since centring uses the final width and height.
        Windows.Forms.SwForm.CenterFormInScreen(frm)
        ' Returns the same prefix the save method returns, for example "frmImportWizard.".
        Return strFormName & "."
    End Function

#End Region
#Region " ShowDialog Functions "
    ''' <summary>
    ''' Opens the wizard modally and always returns String.Empty once it closes.
    ''' </summary>
    Public Function ShowImportWizardDialog() As String
        Dim frm As frmImportWizard
        Dim strError As String


        strError = String.Empty

        ' A new form is created on every call, so the form object keeps nothing from an earlier
        ' run. Anything that must last across runs has to live in this instance.
        frm = New frmImportWizard
        ' The form receives this instance and reads its settings through it, so Initialize
        ' must run before ShowDialog.
        frm.Initialize(Me)

        ' ShowDialog blocks until the user closes the wizard. Its DialogResult is not kept, so the
        ' caller cannot tell how the wizard was closed.
        frm.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, unlike one shown with Show,
        ' so it is disposed here once ShowDialog returns.
        frm.Dispose()
        Return strError

    End Function
    ''' <summary>
    ''' If Initialize returns error text, that text is returned and the dialog is not shown.
    ''' Otherwise the dialog opens modally and an empty string is returned.
    ''' </summary>
    Public Function ShowImportWizardSetDialog(ByVal strWizardXmlFile As String) As String
        Dim frm As New frmImportWizardSet
        Dim strError As String

        ' Initialize receives this instance and the wizard XML file name before anything is shown.
        ' Its return value is treated as an error message, and empty means the form is ready.
        strError = frm.Initialize(Me, strWizardXmlFile)
        ' The comparison is with "", which VB treats as equal to String.Empty and also to Nothing.
        ' A Nothing return from Initialize therefore counts as success too.
        If strError <> "" Then
            ' The form was created but never shown, so it is disposed here before the error text
            ' goes back to the caller.
            frm.Dispose()
            Return strError
        End If

        frm.ShowDialog()
        frm.Dispose()
        ' strError is empty at this point, because any non-empty value already returned above.
        Return strError
    End Function
    ''' <summary>
    ''' ActionTypeFromString parses the enum member name, so pass it intActionType.ToString
    ''' rather than this result.
    ''' </summary>
    Public Shared Function ActionTypeToString(ByVal intActionType As ImportWizardActionType) As String
        ' ToString gives the member name. A value with no member gives its number as text instead,
        ' and StrUncram then works on that text.
        Return SwString.StrUncram(intActionType.ToString)
    End Function

    ''' <summary>
    ''' Nothing, blank or unrecognised text maps to None instead of throwing. Matching is
    ''' case-sensitive. A numeric string such as "3" parses to that value even if no member has
    ''' it.
    ''' </summary>
    Public Shared Function ActionTypeFromString(ByVal strActionType As String) As ImportWizardActionType
        Try
            ' Enum.Parse also accepts spaces around a name and a comma-separated list of names,
            ' which it combines with a bitwise Or. Input such as "AddCompanies, UpdateCompanies"
            ' therefore returns a combined value rather than None.
            Return CType(System.Enum.Parse(GetType(ImportWizardActionType), strActionType), ImportWizardActionType)
        Catch ex As Exception
            ' Every parse failure lands here and its exception detail is dropped. None then leads
            ' GetFieldList to an empty collection, and ActionTypeIsUpdateOrDeleteAction returns
            ' False for it.
            Return ImportWizardActionType.None
        End Try
    End Function
    ''' <summary>
    ''' Decided only by the member name prefix. DeleteExistingParts and UpdateCompanies give
    ''' True; AddCompanies and LoadLookupTable give False. Renaming an enum member can change
    ''' the result. Or evaluates both tests, but the result matches OrElse.
    ''' </summary>
    Public Shared Function ActionTypeIsUpdateOrDeleteAction(ByVal intActionType As ImportWizardActionType) As Boolean
        ' Examples by prefix: UpdateWireTypes gives True, AddWireTypes gives False and None gives
        ' False. StartsWith with no comparison argument is case-sensitive, so only the exact
        ' capitalised prefixes match.
        Return (intActionType.ToString.StartsWith("Update") Or intActionType.ToString.StartsWith("Delete"))
    End Function
#End Region

#Region " Action Field List Builder "

    ''' <summary>
    ''' Builds the target fields for one action and sets strDatabaseClass to the matching class
    ''' name. For None, LoadLookupTable or any other unlisted action, the collection is empty
    ''' and strDatabaseClass keeps whatever the caller passed in. Fields flagged IsUpdateKey
    ''' form the record key for the action; where two are flagged, the key is the pair. Fields
    ''' come back in the order they are added here.
    ''' </summary>
    Public Shared Function GetFieldList(ByVal intActionType As ImportWizardActionType, _
        ByRef strDatabaseClass As String) As ImportWizardActionFieldCollection

        ' A fresh collection is built on every call, so MergeFieldLists can overwrite flags and
        ' values in the result without changing what later calls return.
        Dim actionFieldCollection As New ImportWizardActionFieldCollection
        ' Holds what AddField returns, so IsUpdateKey can be set on the field that was just added.
        Dim importWizardActionField As ImportWizardActionField


        ' Each Add and Update pair shares one Case, so the two always give the same class name,
        ' fields and key. For example, AddWireTypes and UpdateWireTypes both give WireType as the
        ' key and then WireTypeDescription.
        Select Case intActionType
            ' Companies are keyed by the single field PartDbCompanyCode.
            Case ImportWizardActionType.AddCompanies, ImportWizardActionType.UpdateCompanies
                ' strDatabaseClass is ByRef, so this assignment is how the class name reaches the
                ' caller. Every Case sets it before adding any field.
                strDatabaseClass = "Database.Company"
                ' In every Case the key fields are added first, so they always lead the returned
                ' list.
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("PartDbCompanyCode", True, "CompanyCode", "CompanyCode"))
                importWizardActionField.IsUpdateKey = True
                ' Most fields pass the literal "{UseFieldName}" third and an empty string fourth.
                ' PartDbCompanyCode above is one of three fields in this method that pass an
                ' explicit name, here CompanyCode, in both places.
                actionFieldCollection.AddField(New ImportWizardActionField("IsMfg", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("IsVendor", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("CompanyName", True, "{UseFieldName}", ""))
                ' From Address1 on, the company fields pass False as the second argument, while
                ' the key and the three fields before Address1 pass True. There are 15 company
                ' fields in all.
                actionFieldCollection.AddField(New ImportWizardActionField("Address1", False, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("Address2", False, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("City", False, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("State", False, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("Zip", False, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("AccountNumber", False, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ContactName", False, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("PhoneMain", False, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("PhoneSales", False, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("FaxMain", False, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("FaxSales", False, "{UseFieldName}", ""))
            ' Keyed by VendorID and DiscountCode together, not by either alone.
            Case ImportWizardActionType.AddDiscountMultipliers, ImportWizardActionType.UpdateDiscountMultipliers
                strDatabaseClass = "Database.DiscountMultiplier"
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("VendorID", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("DiscountCode", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                ' DiscountMultiplier is the only field besides the two keys, so this list has
                ' three entries.
                actionFieldCollection.AddField(New ImportWizardActionField("DiscountMultiplier", True, "{UseFieldName}", ""))
            ' All four part actions share these fields and the MfgID plus MfgPartNumber key.
            ' Only the extended variants get the extra fields below.
            Case ImportWizardActionType.AddNewParts, ImportWizardActionType.UpdateExistingParts, _
                 ImportWizardActionType.AddNewPartsExtended, ImportWizardActionType.UpdateExistingPartsExtended
                ' Example counts: the two plain part actions produce 19 fields, and the two
                ' extended ones produce those 19 plus 27 more, 46 in all.
                strDatabaseClass = "Database.Part"
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgID", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgPartNumber", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                actionFieldCollection.AddField(New ImportWizardActionField("MfgListPrice", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("VendorID", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("VendorPartNumber", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("VendorDiscountCode", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("Description", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("DescriptionShort", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("PDF", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("PdfSubmittal", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("PdfInstall", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("PdfOther", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("IsAccessory", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("IsTopPart", True, "{UseFieldName}", ""))
                ' Every part field before IsTestedPart passes True as the second argument, and
                ' every field from here to the end of the part list passes False.
                actionFieldCollection.AddField(New ImportWizardActionField("IsTestedPart", False, "{UseFieldName}", ""))
                ' SoccIOType and SoccBitmap pass IOType and Ds2CompatibilityString in place of
                ' "{UseFieldName}", the same explicit-name pattern as PartDbCompanyCode.
                actionFieldCollection.AddField(New ImportWizardActionField("SoccIOType", False, "IOType", "IOType"))
                actionFieldCollection.AddField(New ImportWizardActionField("AccessoryClass", False, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("DsPartLookupCode", False, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("SoccBitmap", False, "Ds2CompatibilityString", "Ds2CompatibilityString"))
                ' Re-tests the action so that only the two extended variants receive the
                ' physical size and D/T fields. The plain variants stop at SoccBitmap.
                Select Case intActionType

                    ' The inner Select has no Case Else, so the plain variants pass through it
                    ' with nothing added.
                    Case ImportWizardActionType.AddNewPartsExtended, ImportWizardActionType.UpdateExistingPartsExtended
                        actionFieldCollection.AddField(New ImportWizardActionField("PhysWidth", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("PhysHeight", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("PhysDepth", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("D4", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("D5", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("D6", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T1", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T2", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T3", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T4", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T5", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T6", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T7", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T8", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T9", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T10", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T11", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T12", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T13", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T14", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T15", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T16", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T17", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T18", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T19", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("T20", False, "{UseFieldName}", ""))
                        actionFieldCollection.AddField(New ImportWizardActionField("TA", False, "{UseFieldName}", ""))
                End Select
            ' Delete lists only the two key fields.
            Case ImportWizardActionType.DeleteExistingParts
                ' This list has two entries, both of them keys, and no other part fields.
                strDatabaseClass = "Database.Part"
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgID", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgPartNumber", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
            Case ImportWizardActionType.AddPartItemCodes, ImportWizardActionType.UpdatePartItemCodes
                ' The same MfgID plus MfgPartNumber key as Database.Part, followed by ItemCode and
                ' PartType, so this list has four fields.
                strDatabaseClass = "Database.PartProperties.PartItemCode"
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgID", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgPartNumber", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                actionFieldCollection.AddField(New ImportWizardActionField("ItemCode", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("PartType", True, "{UseFieldName}", ""))
            ' Keyed by ItemCode plus PointName, the same pair used for item code point types.
            Case ImportWizardActionType.AddItemCodePoints, ImportWizardActionType.UpdateItemCodePoints
                ' Five fields in all: the two keys, then PointNameCell, SoftwareNameCell and
                ' DefaultWirePartNumber.
                strDatabaseClass = "Database.PartProperties.ItemCodePoint"
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("ItemCode", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("PointName", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                actionFieldCollection.AddField(New ImportWizardActionField("PointNameCell", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("SoftwareNameCell", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("DefaultWirePartNumber", True, "{UseFieldName}", ""))
            Case ImportWizardActionType.AddItemCodePointTypes, ImportWizardActionType.UpdateItemCodePointTypes
                ' Three fields: the same ItemCode and PointName key as item code points, then
                ' PointType.
                strDatabaseClass = "Database.PartProperties.ItemCodePointType"
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("ItemCode", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("PointName", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                actionFieldCollection.AddField(New ImportWizardActionField("PointType", True, "{UseFieldName}", ""))
            Case ImportWizardActionType.AddWireParts, ImportWizardActionType.UpdateWireParts
                ' Four fields: the MfgID and MfgPartNumber key, then WireColor and WireType.
                ' WireType here is a plain field, while the wire type actions use it as their only
                ' key.
                strDatabaseClass = "Database.PartProperties.WirePart"
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgID", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgPartNumber", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                actionFieldCollection.AddField(New ImportWizardActionField("WireColor", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("WireType", True, "{UseFieldName}", ""))
            ' Keyed by WireType alone.
            Case ImportWizardActionType.AddWireTypes, ImportWizardActionType.UpdateWireTypes
                strDatabaseClass = "Database.PartProperties.WireType"
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("WireType", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                ' This list has two fields, so the wire type actions carry the smallest list in
                ' this method except DeleteExistingParts, which ties with it.
                actionFieldCollection.AddField(New ImportWizardActionField("WireTypeDescription", True, "{UseFieldName}", ""))

            ' The detail actions use the same MfgID plus MfgPartNumber key as the part
            ' actions. Each has only an Add variant.
            Case ImportWizardActionType.AddSensorDetail
                ' Every sensor field passes True second. The list runs from the two keys through
                ' ShapeTermText20, 68 fields in all.
                strDatabaseClass = "Database.Part.Sensor"
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgID", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgPartNumber", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                actionFieldCollection.AddField(New ImportWizardActionField("HasTempSensor", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasTempTransmitter", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasRhTransmitter", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasOtherSensor", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("OtherSensorType", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("OtherSensorMeasuredRange", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("TempRange", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("TempSensorIoType", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("TempTransmitterSignalType4to20mA", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("TempTransmitterSignalType0to1Vdc", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("TempTransmitterSignalType0to5Vdc", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("TempTransmitterSignalType0to10Vdc", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("RhTransmitterSignalType4to20mA", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("RhTransmitterSignalType0to1Vdc", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("RhTransmitterSignalType0to5Vdc", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("RhTransmitterSignalType0to10Vdc", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("OtherSensorSignalType4to20mA", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("OtherSensorSignalType0to1Vdc", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("OtherSensorSignalType0to5Vdc", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("OtherSensorSignalType0to10Vdc", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("SecondarySignalTypeList", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("PowerSource24Vac", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("PowerSource24Vdc", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("MountingLocation", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("CommunicationBus", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("Accuracy", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasSetPtAdjust", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasPushButtonOverride", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasDisplay", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasThermometer", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("DisplayFormat", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasAudibleAlarm", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("NumberOfRelays", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("Configuration", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("NumberOfTerminals", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("NumberOfIoPoints", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("IoType1", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("IoType2", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("IoType3", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("IoContacts1", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("IoContacts2", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("IoContacts3", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShowCommunicationTerminals", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShowDifferentialTerminals", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("DifferentialTerminalText1", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("DifferentialTerminalText2", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText1", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText2", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText3", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText4", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText5", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText6", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText7", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText8", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText9", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText10", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText11", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText12", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText13", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText14", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText15", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText16", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText17", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText18", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText19", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ShapeTermText20", True, "{UseFieldName}", ""))

            Case ImportWizardActionType.AddValveBodyDetail
                ' Thirteen fields: the two keys, then eleven valve body fields ending with
                ' ValveMaxGpm.
                strDatabaseClass = "Database.Part.ValveBody"
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgID", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgPartNumber", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                actionFieldCollection.AddField(New ImportWizardActionField("ValvePattern", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveBodyStyle", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveConnection", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveBodyMaterial", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveBodyRating", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveMediumLiquid", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveMediumSteam", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveFlowCharacteristics", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveBodySize", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveCvRating", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveMaxGpm", True, "{UseFieldName}", ""))

            Case ImportWizardActionType.AddActuatorDetail
                ' Select Case matches by value, so handling the actuator after the valve body
                ' here, unlike the order in ActionListByGroup, has no effect. This list holds the
                ' two keys and 86 more fields, 88 in all.
                strDatabaseClass = "Database.Part.Actuator"
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgID", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgPartNumber", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorProductLine", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorType", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorSubType", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorSignal", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorSignalSubType", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorAuxSwitches", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorStrokeMovement", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorPositionFeedback", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorShapeClass", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorDeviceValve", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorDeviceDamper", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorHasFeedback", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorHasPositioner", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorIsDoubleActing", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorHasFailSafe", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorPowerSourcePneumatic", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorPowerSource12Vac", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorPowerSource12Vdc", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorPowerSource24Vac", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorPowerSource24Vdc", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorPowerSource110Vac", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorPowerSource120Vac", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorPowerSource208Vac", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorPowerSource220Vac", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorPowerSource230Vac", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorPowerSource240Vac", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorSignalRange", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorVaRating", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorAirConsumption", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorNemaRating", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorAcFreq50", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorAcFreq60", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorTorqueInLb", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ActuatorImageFileName", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasSection1", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasSection2", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasSection3", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasSection4", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasSection5", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("HasSection6", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C1", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C1Text", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C1Ground", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C2", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C2Text", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C2Ground", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C3", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C3Text", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C3Ground", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C4", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C4Text", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C4Ground", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C5", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C5Text", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C5Ground", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C6", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C6Text", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C6Ground", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C7", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C7Text", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("C7Ground", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("R1Show", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("R1Text", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("R2Show", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("R2Text", True, "{UseFieldName}", ""))
                ' S1Text comes before S1 and S4Text before S4, while S2, S3, S5 and S6 have no
                ' Text field. The collection keeps exactly this order.
                actionFieldCollection.AddField(New ImportWizardActionField("S1Text", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("S1", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("S1NoShow", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("S2", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("S2NoShow", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("S3", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("S3NoShow", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("S4Text", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("S4", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("S4NoShow", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("S5", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("S5NoShow", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("S6", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("S6NoShow", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("SConnect", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("V1", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("V2", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("V3", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("V4", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("V5", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("V6", True, "{UseFieldName}", ""))

            Case ImportWizardActionType.AddValveAssemblyDetail
                ' Fourteen fields: the two keys, then twelve assembly fields, from ValvePartBody
                ' through ValveCloseOffStemDown20Psi.
                strDatabaseClass = "Database.Part.ValveAssembly"
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgID", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                importWizardActionField = actionFieldCollection.AddField( _
                    New ImportWizardActionField("MfgPartNumber", True, "{UseFieldName}", ""))
                importWizardActionField.IsUpdateKey = True
                actionFieldCollection.AddField(New ImportWizardActionField("ValvePartBody", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValvePartActuator", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValvePartLinkage", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValvePartPositioner", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValvePartAccessory", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveHasFailSafe", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveFailSafePosition", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveAssemblySignalRange", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveCloseOffStemUp15Psi", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveCloseOffStemUp20Psi", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveCloseOffStemDown15Psi", True, "{UseFieldName}", ""))
                actionFieldCollection.AddField(New ImportWizardActionField("ValveCloseOffStemDown20Psi", True, "{UseFieldName}", ""))
        End Select

        Return actionFieldCollection

    End Function

    ''' <summary>
    ''' Applies saved field settings onto collFieldsBase in place. If collFieldsToMerge is
    ''' empty, the base list is left exactly as it was. Otherwise every base field is first
    ''' excluded. Then each saved field that matches a base field by FieldName copies its
    ''' IsIncluded, Value and ImportEnumAs. Example: base A, B, C merged with saved A (included)
    ''' and X gives A included, B and C excluded, and X ignored. IsUpdateKey is not copied, so
    ''' the key fields always come from GetFieldList. Always returns an empty string.
    ''' </summary>
    Public Shared Function MergeFieldLists(ByVal collFieldsBase As ImportWizardActionFieldCollection, _
        ByVal collFieldsToMerge As ImportWizardActionFieldCollection) As String

        Dim fieldSourceBase As ImportWizardActionField
        Dim fieldBase As ImportWizardActionField
        Dim fieldSourceToMerge As ImportWizardActionField
        Dim strError As String

        strError = String.Empty

        ' The check comes before the pass that excludes every field, so an empty saved list keeps
        ' GetFieldList's defaults instead of switching every field off. collFieldsToMerge must not
        ' be Nothing, since Count is read on it directly.
        If collFieldsToMerge.Count = 0 Then
            Return strError
        End If

        ' Because everything is excluded first, a base field that is absent from the saved
        ' settings ends up not included. This covers a field added to GetFieldList after the
        ' settings were saved.
        For Each fieldSourceBase In collFieldsBase
            ' Only IsIncluded is reset here. Value and ImportEnumAs on base fields with no saved
            ' match keep what GetFieldList gave them.
            fieldSourceBase.IsIncluded() = False
        Next

        For Each fieldSourceToMerge In collFieldsToMerge
            ' Item returns Nothing when no base field has this name, so saved fields that no
            ' longer exist are skipped without error. If the saved list names a field twice,
            ' the later entry wins.
            fieldBase = collFieldsBase.Item(fieldSourceToMerge.FieldName)
            If Not fieldBase Is Nothing Then
                ' A saved field marked as not included stays excluded, so a merge cannot switch on
                ' a field that the saved settings had switched off.
                fieldBase.IsIncluded = fieldSourceToMerge.IsIncluded
                ' Value and ImportEnumAs are copied even when the saved field is excluded, so an
                ' excluded field still carries its saved Value and ImportEnumAs.
                fieldBase.Value = fieldSourceToMerge.Value
                fieldBase.ImportEnumAs = fieldSourceToMerge.ImportEnumAs
            End If
        Next

        Return strError
    End Function
#End Region

End Class 'ImportWizard
