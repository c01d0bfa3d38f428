''' <summary>
''' Wraps one parts database connection and offers lookups and list-filling helpers over it. The
''' property definitions and their integer value lists are loaded together, lazily, on first use of
''' the property table or by Initialize, and then held in memory. The name lookups, property lookups
''' and combo box fillers all read from those in-memory lists. Every method that queries the
''' database directly pairs Open with Close around its work, passing back the flag Open set, and
''' reports failure through an error string rather than by throwing. A separate string-keyed cache
''' of lookup tables is kept for callers to fill and read.
''' </summary>
Public Class PartsDb
    ''' <summary>
    ''' Meant to be compared with the DatabaseVersion value that ValidateVersion reads from the
    ''' Constants table.
    ''' </summary>
    Public Const CurrentDatabaseVersion As Integer = 6

    ''' <summary>
    ''' Chooses whether a combo box gets an extra first entry, and what text that entry shows; see
    ''' EmptyTextString.
    ''' </summary>
    Public Enum PopulateComboboxEmptyText As Integer
        NoBlankEntry
        EmptyString
        All
        [Any]
    End Enum

    ''' <summary>
    ''' Every query method opens and closes this connection around its own work, so it can be
    ''' reassigned between calls.
    ''' </summary>
    Private mvarPartsDbConnection As Aldenor.Data.SwDbConnection

    Public Property PartsDbConnection() As Aldenor.Data.SwDbConnection
        Get
            Return mvarPartsDbConnection
        End Get
        Set(ByVal Value As Aldenor.Data.SwDbConnection)
            mvarPartsDbConnection = Value
        End Set
    End Property

    Private mvarQLib As Aldenor.DbManager.QLibrary

    ''' <summary>
    ''' Loaded on first read and kept after that. If loading fails, the field stays Nothing, so the
    ''' next read tries again and shows the message box again.
    ''' </summary>
    Public ReadOnly Property QLib() As Aldenor.DbManager.QLibrary
        Get
            If mvarQLib Is Nothing Then
                ' The search list begins with the application folder and then has its System
                ' subfolder added, so LoadQLibrary is handed both places to look.
                Dim strPath As String = Aldenor.IO.SwFile.ApplicationPath
                Dim strFileName As String = strPath
                Dim strError As String
                strFileName = Aldenor.IO.SwFile.PathListAddPath(strFileName, strPath & "\System")
                mvarQLib = Aldenor.DbManager.ImportScript.LoadQLibrary(strFileName, strError)
                If mvarQLib Is Nothing Then
                    System.Windows.Forms.MessageBox.Show("Unable to load QLibrary XML file: " & strError, "Designer Suite 2005", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                End If
            End If

            Return mvarQLib
        End Get
    End Property

    Private mboolInitialized As Boolean

    Private mvarPropertyTable As PartsDbPropertyTable
    Private mvarPropertyCollection As PartsDbPropertyCollection

    ''' <summary>
    ''' The getter loads the table on first read, so lookups work even when Initialize was never
    ''' called.
    ''' </summary>
    Private Property PropertyTable() As PartsDbPropertyTable
        Get
            ' LoadPropertyTableFromDatabase assigns the new table object before filling it, so
            ' after a failed load this check no longer sees Nothing and no reload is tried.
            If mvarPropertyTable Is Nothing Then LoadPropertyTableFromDatabase()
            Return mvarPropertyTable
        End Get
        Set(ByVal Value As PartsDbPropertyTable)
            mvarPropertyTable = Value
        End Set
    End Property

    Private Property PropertyCollection() As PartsDbPropertyCollection
        Get
            ' The test is on the table field, not the collection field, because both are filled by
            ' the same load.
            If mvarPropertyTable Is Nothing Then LoadPropertyTableFromDatabase()
            Return mvarPropertyCollection
        End Get
        Set(ByVal Value As PartsDbPropertyCollection)
            mvarPropertyCollection = Value
        End Set
    End Property

    ''' <summary>
    ''' The key is a caller-chosen string and each entry is an SwLookupTable built around a
    ''' DataTable; it stays Nothing until the first StoreDataTableInCache.
    ''' </summary>
    Private mvarDataTableCache As Collection

    Public Property DataTableCache As Collection
        Get
            Return mvarDataTableCache
        End Get
        Set(ByVal Value As Collection)
            mvarDataTableCache = Value
        End Set
    End Property

#Region "Constructor"
    ''' <summary>
    ''' Takes only the file name from the globals' connection and builds a new connection of its
    ''' own.
    ''' </summary>
    Public Sub New(ByVal dsGlobals As DsGlobals)
        Me.New(dsGlobals.GetPartsDbConnection.FileName)
    End Sub

    Public Sub New(ByVal strPartsDbFileName As String)
        Me.PartsDbConnection = New Data.SwDbConnection(strPartsDbFileName)
    End Sub
#End Region

#Region "Initialize / Uninitialize"
    ''' <summary>
    ''' Returns an empty string on success. The loaded flag is set only when loading succeeds, so a
    ''' failed call can be repeated, and a call after a success does nothing and returns an empty
    ''' string.
    ''' </summary>
    Public Function Initialize() As String
        Dim strError As String = String.Empty

        If Not mboolInitialized Then
            strError = LoadPropertyTableFromDatabase()
            If strError <> "" Then GoTo Cleanup
        End If

        mboolInitialized = True

Cleanup:
        Return strError
    End Function
#End Region

#Region "ValidateVersion"
    ''' <summary>
    ''' Returns False with the open error in strMessage when the connection cannot be opened.
    ''' Otherwise it compares the stored version, for example 6 against a required 6 gives True with
    ''' an empty message, while 5 against 6 gives False with the long explanation.
    ''' </summary>
    Public Function ValidateVersion(ByVal intRequiredVersion As Integer, ByRef strMessage As String) As Boolean
        Dim boolResult As Boolean
        Dim boolOpenedHere As Boolean
        Dim strError As String = String.Empty
        Dim dbCmd As Data.SwDbCommand
        Dim intVersionNumber As Integer
        Dim strQuery As String

        dbCmd = Me.PartsDbConnection.Open(boolOpenedHere, strError)
        If dbCmd Is Nothing Then
            strMessage = strError
        Else
            strQuery = "SELECT DatabaseVersion FROM Constants"
            ' Any error from this query goes into strError but is not copied to strMessage, so a
            ' failed read shows up only as a low version number.
            intVersionNumber = dbCmd.ExecuteScalarInteger(strQuery, strError, 0)
            boolResult = (intVersionNumber >= intRequiredVersion)
            If Not boolResult Then
                strMessage = "The current Parts Database is out of date.  A recent change in Designer Suite 2005 requires that a newer version be used.  If you are not using a customized version of the Parts Database, you can select the default Parts.mdb file that is installed with Designer Suite 2005.  If your Parts Datbase has been customized using the Database Manager, you should rerun your updates using the updated Parts.mdb as the starting database.  If your update was given to you by your Database Administrator, please contact them to provide you an update." & vbCrLf & vbCrLf & "You can select the Parts Database by choosing Options from the Tools menu and selecting the Parts Database tab." & vbCrLf & vbCrLf & "If you continue to use the currently selected (and outdated) Parts Database, some functionality may not work and you may receive unusual error messages."
            Else
                strMessage = String.Empty
            End If
        End If
        ' Reached on both branches, so the connection state is restored even when opening failed.
        Me.PartsDbConnection.Close(boolOpenedHere)
        Return boolResult
    End Function
#End Region

#Region "IncludesDatabaseName"
    ''' <summary>
    ''' Returns True when at least one DatabaseNames row has exactly this name. When the connection
    ''' cannot be opened, the function value is never assigned and it returns False.
    ''' </summary>
    Public Function IncludesDatabaseName(ByVal strDatabaseName As String) As Boolean
        Dim boolOpenedHere As Boolean
        Dim dbCmd As Data.SwDbCommand
        Dim dr As DataRow
        Dim strQuery As String
        Dim strError As String

        strError = String.Empty
        dbCmd = Me.PartsDbConnection.Open(boolOpenedHere, strError)
        If Not dbCmd Is Nothing Then
            ' The name goes through StrSql before being joined into the SQL text.
            strQuery = "SELECT * FROM DatabaseNames WHERE DatabaseName = " & Types.SwString.StrSql(strDatabaseName)
            dr = dbCmd.ExecuteDataRow(strQuery, "DatabaseNames", strError)
            IncludesDatabaseName = (Not dr Is Nothing)
        End If
        Me.PartsDbConnection.Close(boolOpenedHere)

    End Function
#End Region

#Region "LoadPropertyTableFromDatabase"
    ''' <summary>
    ''' Builds the property table, where each row's full name is ClassName.PropertyName (for example
    ''' a class "Part" with property "Color" gives "Part.Color"), then attaches each property's
    ''' value list. It returns the first error met, or an empty string.
    ''' </summary>
    Private Function LoadPropertyTableFromDatabase() As String
        Dim strQuery As String
        Dim strError As String

        Me.PropertyTable = New PartsDbPropertyTable(Me.PartsDbConnection)
        ' Ordering by ClassID and then PropertyID sets the order of the collection that the value
        ' loader looks properties up in.
        strQuery =
                "SELECT [ClassName] & '.' & [PropertyName] AS PropertyFullName, [_ClassIndex].ClassID, [_PropertyIndex].PropertyID, [_PropertyIndex].[Position] FROM _ClassIndex INNER JOIN _PropertyIndex ON [_ClassIndex].ClassID = [_PropertyIndex].ClassID ORDER BY [_ClassIndex].ClassID, [_PropertyIndex].PropertyID"

        strError = Me.PropertyTable.LoadFromDatabase(strQuery, PartsDbPropertyTableGeneratedBase.LoadFromDatabaseFlags.PreloadAllObjects)
        If strError <> "" Then GoTo Cleanup
        ' The collection is taken before the values are loaded because
        ' LoadPropertyValuesFromDatabase finds properties through it.
        Me.PropertyCollection = Me.PropertyTable.GetCollection(False)
        strError = LoadPropertyValuesFromDatabase()
        If strError <> "" Then GoTo Cleanup

Cleanup:
        Return strError
    End Function
#End Region

#Region "LoadPropertyValuesFromDatabase"
    ''' <summary>
    ''' Reads every integer value row and appends each one to its property's PropertyValues.
    ''' Properties are looked up in PropertyCollection by their ID converted to text.
    ''' </summary>
    Private Function LoadPropertyValuesFromDatabase() As String
        Dim strQuery As String
        Dim strError As String
        Dim ptbValues As New PartsDbPropertyValueTable(Me.PartsDbConnection)
        Dim pcvValue As PartsDbPropertyValue
        Dim prpProperty As PartsDbProperty
        Dim pcvValues As PartsDbPropertyValueCollection

        ' Rows with PropertyValue of zero or less are left out. The PropertyID order keeps each
        ' property's rows next to each other, and PropertyDisplayOrder sets the order values
        ' appear in the combo boxes.
        strQuery = "SELECT *, PropertyValue AS PropertyValueInteger FROM _PropertyValues_Integer WHERE PropertyValue > 0 ORDER BY PropertyID, PropertyDisplayOrder"
        strError = ptbValues.LoadFromDatabase(strQuery, PartsDbPropertyValueTableGeneratedBase.LoadFromDatabaseFlags.PreloadAllObjects)
        If strError <> "" Then GoTo Cleanup
        pcvValues = ptbValues.GetCollection(False)

        prpProperty = Nothing
        For Each pcvValue In pcvValues
            ' Because rows arrive grouped by PropertyID, the property found for the previous row
            ' is reused until the ID changes, which saves a collection lookup per row.
            If Not prpProperty Is Nothing AndAlso pcvValue.PropertyID = prpProperty.PropertyID Then
                ' No need to reload
            Else
                prpProperty = Me.PropertyCollection.Item(CStr(pcvValue.PropertyID))
            End If
            ' An unknown ID stops the loop. Values already attached to earlier properties stay in
            ' place.
            If prpProperty Is Nothing Then
                strError = "Unable to find property #" & pcvValue.PropertyID
                GoTo Cleanup
            End If
            prpProperty.PropertyValues.Add(pcvValue)
        Next

Cleanup:
        LoadPropertyValuesFromDatabase = strError
    End Function
#End Region

#Region "FindPropertyId"
    ''' <summary>
    ''' Returns 0 when the name is not found, and the combo box fillers below treat 0 as that
    ''' failure. Any message comes from FindByPropertyFullName through strError.
    ''' </summary>
    Public Function FindPropertyIdByName(ByVal strPropertyFullName As String, Optional ByRef strError As String = "") As Integer
        Dim prpProperty As PartsDbProperty

        prpProperty = Me.PropertyTable.FindByPropertyFullName(strPropertyFullName, strError)
        If prpProperty Is Nothing Then
            Exit Function
        End If
        Return prpProperty.PropertyID
    End Function

    ''' <summary>
    ''' Same as the single-name version, but passes a list of class names together with the
    ''' property's own name to the table's lookup.
    ''' </summary>
    Public Function FindPropertyIdByName(ByVal strClassNames() As String, ByVal strPropertyLocalName As String, Optional ByRef strError As String = "") As Integer
        Dim prpProperty As PartsDbProperty

        prpProperty = Me.PropertyTable.FindByPropertyFullName(strClassNames, strPropertyLocalName, strError)
        If prpProperty Is Nothing Then
            Exit Function
        End If
        Return prpProperty.PropertyID
    End Function
#End Region

    ''' <summary>
    ''' Returns 0 when the property is not found; callers cannot tell this apart from a stored
    ''' Position of 0.
    ''' </summary>
    Public Function FindPropertyPositionByName(ByVal strPropertyFullName As String, Optional ByRef strError As String = "") As Integer
        Dim prpProperty As PartsDbProperty

        prpProperty = Me.PropertyTable.FindByPropertyFullName(strPropertyFullName, strError)
        If prpProperty Is Nothing Then
            Exit Function
        End If
        Return prpProperty.Position
    End Function

    ''' <summary>
    ''' Unlike the ID lookups, this overwrites strError with its own message when nothing is found,
    ''' and returns Nothing.
    ''' </summary>
    Public Function FindPropertyByName(ByVal strPropertyFullName As String, Optional ByRef strError As String = "") As PartsDbProperty
        Dim prpPropertyResult As PartsDbProperty

        prpPropertyResult = Me.PropertyTable.FindByPropertyFullName(strPropertyFullName, strError)
        If prpPropertyResult Is Nothing Then
            strError = "Unable to find information on property '" & strPropertyFullName & "'"
        Else
        End If
        Return prpPropertyResult
    End Function

#Region "PopulateCombobox fucnctions"
    ''' <summary>
    ''' NoBlankEntry falls to the Else branch and also gives an empty string, although the fillers
    ''' only call this when a blank entry is wanted.
    ''' </summary>
    Public Function EmptyTextString(ByVal intEmptyText As PopulateComboboxEmptyText) As String
        Select Case intEmptyText
            Case PopulateComboboxEmptyText.EmptyString
                Return String.Empty
            Case PopulateComboboxEmptyText.All
                Return "All"
            Case PopulateComboboxEmptyText.Any
                Return "Any"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Runs any SQL, clears the box and adds one SwListBoxItem per row, taking the display text and
    ''' value text from the named columns. On an open or query failure the box is left as it was and
    ''' the error is returned.
    ''' </summary>
    Public Function PopulateComboboxWithQuery(ByVal cbx As System.Windows.Forms.ComboBox, ByVal strCmd As String, ByVal strDisplayFieldName As String, ByVal strValueFieldName As String, Optional ByVal intEmptyText As PopulateComboboxEmptyText = PopulateComboboxEmptyText.NoBlankEntry) As String
        Dim dtMfg As DataTable
        Dim strError As String = String.Empty
        Dim boolOpenedHere As Boolean
        Dim dbCmd As Aldenor.Data.SwDbCommand
        Dim dr As DataRow

        dbCmd = Me.PartsDbConnection.Open(boolOpenedHere, strError)
        If dbCmd Is Nothing Then GoTo Cleanup

        dtMfg = dbCmd.ExecuteDataTable(strCmd, "Query", strError)
        If dtMfg Is Nothing Then GoTo Cleanup

        cbx.Items.Clear()
        ' In this method the leading entry has an empty string as its value; the property-value
        ' fillers use "0" instead.
        If intEmptyText <> PopulateComboboxEmptyText.NoBlankEntry Then cbx.Items.Add(New Windows.Forms.SwListBoxItem(EmptyTextString(intEmptyText), ""))
        For Each dr In dtMfg.Rows
            cbx.Items.Add(New Windows.Forms.SwListBoxItem(Aldenor.Data.SwDataRow.GetStringValue(dr, strDisplayFieldName, "", ""), Aldenor.Data.SwDataRow.GetStringValue(dr, strValueFieldName, "", "")))
        Next
        ' Selection is set only when the leading entry exists; otherwise the box keeps whatever
        ' selection state clearing left.
        If intEmptyText <> PopulateComboboxEmptyText.NoBlankEntry Then cbx.SelectedIndex = 0

Cleanup:
        Me.PartsDbConnection.Close(boolOpenedHere)
        Return strError
    End Function

    ''' <summary>
    ''' Fixes the display column to CompanyName and the value column to MfgID; the caller's SQL must
    ''' return both columns.
    ''' </summary>
    Public Function PopulateComboboxWithMfg(ByVal cbx As System.Windows.Forms.ComboBox, ByVal strCmd As String, Optional ByVal intEmptyText As PopulateComboboxEmptyText = PopulateComboboxEmptyText.NoBlankEntry) As String
        Return PopulateComboboxWithQuery(cbx, strCmd, "CompanyName", "MfgID", intEmptyText)
    End Function
#End Region

#Region "PopulateCombobox with property values"
    ''' <summary>
    ''' Resolves the name to an ID and returns the lookup error if it is 0; otherwise it calls the
    ''' ID overload.
    ''' </summary>
    Public Function PopulateComboboxWithPropertyValues(ByVal cbx As System.Windows.Forms.ComboBox, ByVal strPropertyFullName As String, Optional ByVal intEmptyText As PopulateComboboxEmptyText = PopulateComboboxEmptyText.NoBlankEntry) As String
        Dim intPropertyID As Integer
        Dim strError As String = String.Empty

        intPropertyID = FindPropertyIdByName(strPropertyFullName, strError)
        If intPropertyID = 0 Then Return strError

        strError = Me.PopulateComboboxWithPropertyValues(cbx, intPropertyID, intEmptyText)
        Return strError
    End Function

    ''' <summary>
    ''' Fills from the values already in memory, with no database access. Values with a
    ''' PropertyDisplayOrder of zero or less are loaded but not shown.
    ''' </summary>
    Public Function PopulateComboboxWithPropertyValues(ByVal cbx As System.Windows.Forms.ComboBox, ByVal intPropertyID As Integer, Optional ByVal intEmptyText As PopulateComboboxEmptyText = PopulateComboboxEmptyText.NoBlankEntry) As String
        Dim strError As String = String.Empty
        Dim prpProperty As PartsDbProperty
        Dim pcvValue As PartsDbPropertyValue

        ' FindByPropertyId is used here, while the loader looks properties up by item key; both
        ' read the same collection.
        prpProperty = Me.PropertyCollection.FindByPropertyId(intPropertyID)
        If prpProperty Is Nothing Then
            strError = "Unable to find property #" & intPropertyID
            GoTo Cleanup
        End If
        cbx.Items.Clear()
        ' A leading blank entry gets the value "0", which cannot clash with a loaded value because
        ' the loader keeps only values above 0.
        If intEmptyText <> PopulateComboboxEmptyText.NoBlankEntry Then cbx.Items.Add(New Windows.Forms.SwListBoxItem(EmptyTextString(intEmptyText), "0"))
        For Each pcvValue In prpProperty.PropertyValues
            If pcvValue.PropertyDisplayOrder <= 0 Then
            Else
                cbx.Items.Add(New Windows.Forms.SwListBoxItem(pcvValue.PropertyDisplayText, CStr(pcvValue.PropertyValueInteger)))
            End If
        Next
        If intEmptyText <> PopulateComboboxEmptyText.NoBlankEntry Then cbx.SelectedIndex = 0

Cleanup:
        Return strError
    End Function

    ''' <summary>
    ''' Integer master-value version: resolves the name and then calls the ID overload.
    ''' </summary>
    Public Function PopulateComboboxWithPropertyValuesByMasterValue(ByVal cbx As System.Windows.Forms.ComboBox, ByVal strPropertyFullName As String, ByVal intMasterValue As Integer, Optional ByVal intEmptyText As PopulateComboboxEmptyText = PopulateComboboxEmptyText.NoBlankEntry) As String
        Dim intPropertyID As Integer
        Dim strError As String = String.Empty

        intPropertyID = FindPropertyIdByName(strPropertyFullName, strError)
        If intPropertyID = 0 Then Return strError

        strError = Me.PopulateComboboxWithPropertyValuesByMasterValue(cbx, intPropertyID, intMasterValue, intEmptyText)
        Return strError
    End Function

    ''' <summary>
    ''' Shows only values whose MasterValueInteger equals intMasterValue. Unlike the unfiltered
    ''' filler, it does not skip values by display order.
    ''' </summary>
    Public Function PopulateComboboxWithPropertyValuesByMasterValue(ByVal cbx As System.Windows.Forms.ComboBox, ByVal intPropertyID As Integer, ByVal intMasterValue As Integer, Optional ByVal intEmptyText As PopulateComboboxEmptyText = PopulateComboboxEmptyText.NoBlankEntry) As String
        Dim strError As String = String.Empty
        Dim prpProperty As PartsDbProperty
        Dim pcvValue As PartsDbPropertyValue

        prpProperty = Me.PropertyCollection.FindByPropertyId(intPropertyID)
        If prpProperty Is Nothing Then
            strError = "Unable to find property #" & intPropertyID
            GoTo Cleanup
        End If
        cbx.Items.Clear()
        If intEmptyText <> PopulateComboboxEmptyText.NoBlankEntry Then cbx.Items.Add(New Windows.Forms.SwListBoxItem(EmptyTextString(intEmptyText), "0"))
        For Each pcvValue In prpProperty.PropertyValues
            ' An equal value falls to the Else branch and is added; a different one is skipped.
            If pcvValue.MasterValueInteger <> intMasterValue Then
            Else
                cbx.Items.Add(New Windows.Forms.SwListBoxItem(pcvValue.PropertyDisplayText, CStr(pcvValue.PropertyValueInteger)))
            End If
        Next
        If intEmptyText <> PopulateComboboxEmptyText.NoBlankEntry Then cbx.SelectedIndex = 0

Cleanup:
        Return strError
    End Function

    ''' <summary>
    ''' String master-value version of the name overload.
    ''' </summary>
    Public Function PopulateComboboxWithPropertyValuesByMasterValue(ByVal cbx As System.Windows.Forms.ComboBox, ByVal strPropertyFullName As String, ByVal strMasterValue As String, Optional ByVal intEmptyText As PopulateComboboxEmptyText = PopulateComboboxEmptyText.NoBlankEntry) As String
        Dim intPropertyID As Integer
        Dim strError As String = String.Empty

        intPropertyID = FindPropertyIdByName(strPropertyFullName, strError)
        If intPropertyID = 0 Then Return strError

        strError = Me.PopulateComboboxWithPropertyValuesByMasterValue(cbx, intPropertyID, strMasterValue, intEmptyText)
        Return strError
    End Function

    ''' <summary>
    ''' Same filter as the integer form but on MasterValueString. The comparison is VB's &lt;&gt;,
    ''' so an exact text match is needed under the default Option Compare Binary.
    ''' </summary>
    Public Function PopulateComboboxWithPropertyValuesByMasterValue(ByVal cbx As System.Windows.Forms.ComboBox, ByVal intPropertyID As Integer, ByVal strMasterValue As String, Optional ByVal intEmptyText As PopulateComboboxEmptyText = PopulateComboboxEmptyText.NoBlankEntry) As String
        Dim strError As String = String.Empty
        Dim prpProperty As PartsDbProperty
        Dim pcvValue As PartsDbPropertyValue

        prpProperty = Me.PropertyCollection.FindByPropertyId(intPropertyID)
        If prpProperty Is Nothing Then
            strError = "Unable to find property #" & intPropertyID
            GoTo Cleanup
        End If
        cbx.Items.Clear()
        If intEmptyText <> PopulateComboboxEmptyText.NoBlankEntry Then cbx.Items.Add(New Windows.Forms.SwListBoxItem(EmptyTextString(intEmptyText), "0"))
        For Each pcvValue In prpProperty.PropertyValues
            If pcvValue.MasterValueString <> strMasterValue Then
            Else
                cbx.Items.Add(New Windows.Forms.SwListBoxItem(pcvValue.PropertyDisplayText, CStr(pcvValue.PropertyValueInteger)))
            End If
        Next
        If intEmptyText <> PopulateComboboxEmptyText.NoBlankEntry Then cbx.SelectedIndex = 0

Cleanup:
        Return strError
    End Function
#End Region

#Region "PopulateCombo with special list of numbers"
    ''' <summary>
    ''' Lists fixed count choices. Each count n has the value n+1, and each "or More" choice has
    ''' n+1.5; for example "Two" is "3" and "Two or More" is "3.5". Nothing is read from the
    ''' database and the return value is always an empty string.
    ''' </summary>
    Public Function PopulateComboboxWithAtLeastNumbers(ByVal cbx As System.Windows.Forms.ComboBox, ByVal intMaxValue As Integer, Optional ByVal intEmptyText As PopulateComboboxEmptyText = PopulateComboboxEmptyText.NoBlankEntry) As String
        Dim strError As String = String.Empty

        cbx.Items.Clear()
        If intEmptyText <> PopulateComboboxEmptyText.NoBlankEntry Then cbx.Items.Add(New Windows.Forms.SwListBoxItem(EmptyTextString(intEmptyText), ""))
        cbx.Items.Add(New Windows.Forms.SwListBoxItem("None", "1"))
        cbx.Items.Add(New Windows.Forms.SwListBoxItem("One", "2"))
        cbx.Items.Add(New Windows.Forms.SwListBoxItem("One or More", "2.5"))
        ' Each check stops after the pair for that count. With intMaxValue = 2 the box holds None,
        ' One, One or More, Two and Two or More. Any value outside 1 to 5, such as 0 or 8, passes
        ' every check and the list runs through Five or More.
        If intMaxValue = 1 Then GoTo Cleanup
        cbx.Items.Add(New Windows.Forms.SwListBoxItem("Two", "3"))
        cbx.Items.Add(New Windows.Forms.SwListBoxItem("Two or More", "3.5"))
        If intMaxValue = 2 Then GoTo Cleanup
        cbx.Items.Add(New Windows.Forms.SwListBoxItem("Three", "4"))
        cbx.Items.Add(New Windows.Forms.SwListBoxItem("Three or More", "4.5"))
        If intMaxValue = 3 Then GoTo Cleanup
        cbx.Items.Add(New Windows.Forms.SwListBoxItem("Four", "5"))
        cbx.Items.Add(New Windows.Forms.SwListBoxItem("Four or More", "5.5"))
        If intMaxValue = 4 Then GoTo Cleanup
        cbx.Items.Add(New Windows.Forms.SwListBoxItem("Five", "6"))
        cbx.Items.Add(New Windows.Forms.SwListBoxItem("Five or More", "6.5"))
        If intMaxValue = 5 Then GoTo Cleanup


Cleanup:
        If intEmptyText <> PopulateComboboxEmptyText.NoBlankEntry Then cbx.SelectedIndex = 0
        Return strError
    End Function
#End Region

#Region "LoadPart"
    ''' <summary>
    ''' Returns the best-ranked row as a part, or Nothing when the connection, the query or the
    ''' match count fails. The error text is not passed back to the caller.
    ''' </summary>
    Public Function LoadPart(ByVal strMfgPartNumber As String, Optional ByVal strMfgId As String = "", Optional ByVal strDatabaseName As String = "") As PartsDbPart
        Dim strCmd As String
        Dim strError As String = String.Empty
        Dim dtParts As DataTable
        Dim prtResult As PartsDbPart
        Dim dbCmd As Aldenor.Data.SwDbCommand
        Dim boolOpenedHere As Boolean

        prtResult = Nothing
        dbCmd = Me.PartsDbConnection.Open(boolOpenedHere, strError)
        If dbCmd Is Nothing Then GoTo Cleanup

        strCmd = qryPartsDb_FindBestMatch(strMfgPartNumber, strMfgId, strDatabaseName)
        dtParts = dbCmd.ExecuteDataTable(strCmd, "Mfg", strError)
        If dtParts Is Nothing Then GoTo Cleanup
        If dtParts.Rows.Count = 0 Then GoTo Cleanup

        ' Only the first row is used; the ORDER BY in qryPartsDb_FindBestMatch decides which part
        ' that is.
        prtResult = PartsDbPartGeneratedBase.LoadFromDatabase(dtParts.Rows(0))

Cleanup:
        Me.PartsDbConnection.Close(boolOpenedHere)
        Return prtResult
    End Function
#End Region

#Region "ExecuteDataRow, DataTable, NonQuery, Scalar"
    ''' <summary>
    ''' Open, run and Close in one call; returns Nothing on failure, with the reason in strError.
    ''' </summary>
    Public Function ExecuteDataRow(ByVal strCmd As String, ByVal strTableName As String, Optional ByRef strError As String = "") As DataRow
        Dim drRow As DataRow = Nothing
        Dim boolOpenedHere As Boolean
        Dim dbCmd As Aldenor.Data.SwDbCommand

        dbCmd = Me.PartsDbConnection.Open(boolOpenedHere, strError)
        If dbCmd Is Nothing Then
            GoTo Cleanup
        Else
            drRow = dbCmd.ExecuteDataRow(strCmd, strTableName, strError)
            If drRow Is Nothing Then GoTo Cleanup
        End If

Cleanup:
        Me.PartsDbConnection.Close(boolOpenedHere)
        Return drRow
    End Function

    ''' <summary>
    ''' Same pattern as ExecuteDataRow, returning the whole table, or Nothing on failure.
    ''' </summary>
    Public Function ExecuteDataTable(ByVal strCmd As String, ByVal strTableName As String, Optional ByRef strError As String = "") As DataTable
        Dim dtResult As DataTable = Nothing
        Dim boolOpenedHere As Boolean
        Dim dbCmd As Aldenor.Data.SwDbCommand

        dbCmd = Me.PartsDbConnection.Open(boolOpenedHere, strError)
        If dbCmd Is Nothing Then
            GoTo Cleanup
        Else
            dtResult = dbCmd.ExecuteDataTable(strCmd, strTableName, strError)
            If dtResult Is Nothing Then GoTo Cleanup
        End If

Cleanup:
        Me.PartsDbConnection.Close(boolOpenedHere)
        Return dtResult
    End Function

    ''' <summary>
    ''' Returns 0 when the connection cannot be opened, because intResult is never assigned.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal strCmd As String, Optional ByRef strError As String = "") As Integer
        Dim intResult As Integer
        Dim boolOpenedHere As Boolean
        Dim dbCmd As Aldenor.Data.SwDbCommand

        dbCmd = Me.PartsDbConnection.Open(boolOpenedHere, strError)
        If Not dbCmd Is Nothing Then intResult = dbCmd.ExecuteNonQuery(strCmd, strError)

        Me.PartsDbConnection.Close(boolOpenedHere)
        Return intResult
    End Function

    ''' <summary>
    ''' Returns Nothing when the connection cannot be opened; otherwise it passes on whatever the
    ''' command's ExecuteScalar returns.
    ''' </summary>
    Public Function ExecuteScalar(ByVal strCmd As String, Optional ByRef strError As String = "") As Object
        Dim objResult As Object = Nothing
        Dim boolOpenedHere As Boolean
        Dim dbCmd As Aldenor.Data.SwDbCommand

        dbCmd = Me.PartsDbConnection.Open(boolOpenedHere, strError)
        If Not dbCmd Is Nothing Then objResult = dbCmd.ExecuteScalar(strCmd, strError)

        Me.PartsDbConnection.Close(boolOpenedHere)
        Return objResult
    End Function
#End Region

#Region "New Parts Database Query Strings"
    ''' <summary>
    ''' Builds SQL for every part with this MfgPartNumber whose manufacturer and vendor companies
    ''' carry the right flags. The optional database name and manufacturer ID only reorder the rows
    ''' and never filter them.
    ''' </summary>
    Public Function qryPartsDb_FindBestMatch(ByVal strMfgPartNumber As String, Optional ByVal strMfgId As String = "", Optional ByVal strDatabaseName As String = "") As String
        Return "SELECT qryParts.*, " & _
                "Companies_Mfg.CompanyName AS MfgName, Companies_Vendor.CompanyName AS VendorName " & _
                "FROM ((qryParts LEFT JOIN Companies AS Companies_Mfg ON qryParts.MfgID = Companies_Mfg.PartDbCompanyCode) " & _
                "LEFT JOIN Companies AS Companies_Vendor ON qryParts.VendorID = Companies_Vendor.PartDbCompanyCode) " & _
                "LEFT JOIN DatabaseNames ON qryParts.DatabaseName = DatabaseNames.DatabaseName " & _
                "WHERE MfgPartNumber = " & Types.SwString.StrSql(strMfgPartNumber) & _
                " AND Companies_Mfg.IsMfg = True AND Companies_Vendor.IsVendor = True" & _
                " ORDER BY " & _
                Types.SwString.IIf(strDatabaseName <> "", "qryParts.DatabaseName = " & Types.SwString.StrSql(strDatabaseName) & ", ", "") & _
                Types.SwString.IIf(strMfgId <> "", "qryParts.MfgId = " & Types.SwString.StrSql(strMfgId) & ", ", "") & _
                "DatabaseSearchPriority DESC"
    End Function
#End Region

    ''' <summary>
    ''' Replaces any entry stored under the same key, because Collection.Add throws on a duplicate
    ''' key. The table is wrapped in a new SwLookupTable on every store.
    ''' </summary>
    Public Sub StoreDataTableInCache(ByVal dt As DataTable, ByVal strKey As String)
        Dim dataTableOfOldData As DataTable

        If mvarDataTableCache Is Nothing Then mvarDataTableCache = New Collection
        ' Used as an existence check: a key that is absent, or a cache that is still Nothing,
        ' gives Nothing here.
        dataTableOfOldData = GetDataTableFromCache(strKey)
        If Not dataTableOfOldData Is Nothing Then
            mvarDataTableCache.Remove(strKey)
        End If
        mvarDataTableCache.Add(New Aldenor.Data.SwLookupTable(dt), strKey)
    End Sub

    ''' <summary>
    ''' Any exception becomes Nothing, including a missing key (Collection.Item throws for one) and
    ''' a cache that was never created.
    ''' </summary>
    Public Function GetDataTableFromCache(ByVal strKey As String) As DataTable
        Dim table As DataTable

        Try
            Dim lookupTable As Aldenor.Data.SwLookupTable = mvarDataTableCache.Item(strKey)
            table = lookupTable.DataTable

        Catch ex As Exception
            table = Nothing
        End Try

        Return table
    End Function

    ''' <summary>
    ''' Returns the stored wrapper itself rather than its DataTable. A missing key, an empty cache
    ''' or a failed conversion all give Nothing.
    ''' </summary>
    Public Function GetLookupTableFromCache(ByVal strKey As String) As Aldenor.Data.SwLookupTable
        Dim table As Aldenor.Data.SwLookupTable

        Try
            table = mvarDataTableCache.Item(strKey)

        Catch ex As Exception
            table = Nothing
        End Try

        Return table
    End Function
End Class
