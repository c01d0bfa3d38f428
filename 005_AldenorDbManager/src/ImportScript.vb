' Runs XML import scripts that build and fill databases from a class library loaded from
' SwQLibrary.xml. The shared ExecuteScript finds and validates the script file, parses it with
' ParseXml into databases and actions, and calls ResolveLinks to bind database tags, file names
' and library classes; the instance ExecuteScript then walks the actions in order. Each action
' kind has an ExecuteAction helper that returns error text, or a Boolean for importrecords, and
' the walk stops at the first failure. OutputDatabase is state shared between actions:
' selectdatabase or createdatabase sets it, and most table actions read it, so they must come
' after one of those. All messages collect in the ImportScriptParameters message list, whose error
' count decides success.
Option Strict On
Option Explicit On

Imports Aldenor.Applications.Console
Imports Aldenor.Data
Imports Aldenor.Data.Expressions
Imports Aldenor.IO.SwFile
Imports System.Reflection
Imports System.Reflection.Assembly
Imports System.Windows.Forms
Imports System.Xml
Imports Aldenor.Types
Imports Aldenor.Utility
Imports Aldenor.Xml
Imports System.IO
Imports Aldenor.Windows.Forms

''' <summary>
''' Serves both as a console script action, which reads the script name from its parameters, and as
''' an IImportScript. Both entry points end in the shared ExecuteScript.
''' </summary>
Public Class ImportScript
    Implements IImportScript, ISwConsoleScriptAction

    ''' <summary>
    ''' Target of the createtable, createprocedure, copytable, importrecords, addpropertyvalues and
    ''' compactdatabase actions. Only selectdatabase, createdatabase or an including script sets it,
    ''' and it is Nothing until then.
    ''' </summary>
    Private mvarOutputDatabase As SwDbConnection
    Private mvarScriptFileName As String
    ''' <summary>
    ''' These start as empty collections, so a script with no &lt;databases&gt; or &lt;actions&gt;
    ''' element still parses and runs with nothing to do.
    ''' </summary>
    Private mvarDatabases As New SwDbConnectionCollection
    Private mvarActions As New ImportScriptActionCollection
    Private mvarCodeTables As ImportScriptCodeTableCollection

    Public Property ScriptFileName() As String
        Get
            Return mvarScriptFileName
        End Get
        Set(ByVal Value As String)
            mvarScriptFileName = Value
        End Set
    End Property

    Public Property OutputDatabase() As SwDbConnection
        Get
            Return mvarOutputDatabase
        End Get
        Set(ByVal Value As SwDbConnection)
            mvarOutputDatabase = Value
        End Set
    End Property

    Public Property Databases() As SwDbConnectionCollection
        Get
            Return mvarDatabases
        End Get
        Set(ByVal Value As SwDbConnectionCollection)
            mvarDatabases = Value
        End Set
    End Property

    Public Property Actions() As ImportScriptActionCollection
        Get
            Return mvarActions
        End Get
        Set(ByVal Value As ImportScriptActionCollection)
            mvarActions = Value
        End Set
    End Property

    Public Property CodeTables() As ImportScriptCodeTableCollection
        Get
            Return mvarCodeTables
        End Get
        Set(ByVal Value As ImportScriptCodeTableCollection)
            mvarCodeTables = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads the class library from the fixed names SwQLibrary.xml and SwQLibrary.xsd. On failure
    ''' it returns Nothing and puts prefixed text in strError, so callers can report that text as it
    ''' stands.
    ''' </summary>
    Public Shared Function LoadQLibrary(ByVal strPathList As String, ByRef strError As String) As QLibrary

        Dim qLib As QLibrary

        Dim strQLibraryFileName As String = "SwQLibrary.xml"
        Dim strQLibrarySchemaFileName As String = "SwQLibrary.xsd"

        qLib = QLibrary.LoadFromXmlFile(strQLibraryFileName, strQLibrarySchemaFileName, strError)
        If (qLib Is Nothing) Then
            strError = "Unable to load QLibrary: " & strError
            Return Nothing
        End If

        Return qLib

    End Function

    ''' <summary>
    ''' Console entry point. The RootPath and FileName parameters must both be non-empty. The root
    ''' path alone becomes the search path list, and the run is non-interactive, so no message boxes
    ''' wait for a user.
    ''' </summary>
    Public Function ExecuteAction( _
      ByVal conAction As SwConsoleScriptAction _
      ) As SwMessageCollection Implements ISwConsoleScriptAction.ExecuteAction

        Dim strError As String = String.Empty
        Dim strRootPath As String
        Dim strScriptFileName As String
        Dim strPathList As String

        'Get the root path directory
        strRootPath = conAction.Parameters.GetParameterValue("RootPath", "")

        'test if root path isn't nothing
        If strRootPath = "" Then
            strError = "The 'RootPath' parameter was not specified'"
            GoTo ErrorExit
        End If

        'Get the filename of the importscript located in the root directory
        strScriptFileName = conAction.Parameters.GetParameterValue("FileName", "")

        'test if the script file name is specified
        If strScriptFileName = "" Then
            strError = "The 'FileName' parameter was not specified'"
            GoTo ErrorExit
        End If

        'set up path list containing the "root directory of the import
        '"script", so filenames (xml, dtd,....) without extra path info can
        'be resolved
        strPathList = strRootPath

        ' The shared runner reports failures inside its message collection, so this return is
        ' taken whether the script succeeds or not.
        Return ExecuteScript(strScriptFileName, strPathList, False, conAction.Server)

' Reached only when a parameter is missing. The problem is returned as a one-message error
' collection instead of being thrown.
ErrorExit:
        If strError <> "" Then
            'we already have an error ' so create a new collection
            Dim err As New SwMessageCollection

            err.Add(New SwMessage("Unable to execute Import Script Console Action: " & strError, SwMessageType.swmsgError))

            Return err

        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Instance wrapper so the shared runner can be reached through the IImportScript interface.
    ''' </summary>
    Public Function ExecuteScript_NonShared(ByVal strImportScriptFileName As String, _
        ByVal strPathList As String, _
        ByVal boolInteractive As Boolean, _
        ByVal srvServer As SwServer) As SwMessageCollection Implements IImportScript.ExecuteScript

        Return ExecuteScript(strImportScriptFileName, strPathList, boolInteractive, srvServer)

    End Function

    ''' <summary>
    ''' Loads the library, locates and validates the script, parses and links it, and then runs it
    ''' with fresh parameters. Every failure jumps to ErrorExit, which closes the status form, turns
    ''' strError into an error message and returns the message list. Callers therefore test the
    ''' list's ErrorCount; there is no Boolean result.
    ''' </summary>
    Public Shared Function ExecuteScript(ByVal strImportScriptFileName As String, _
        ByVal strPathList As String, _
        ByVal boolInteractive As Boolean, _
        ByVal srvServer As SwServer) As SwMessageCollection

        Dim impScript As ImportScript
        Dim impParams As New ImportScriptParameters
        Dim qLib As QLibrary
        Dim strError As String = String.Empty
        Dim frmStatus As SwStatusForm = Nothing
        Dim xrImportScript As SwXmlReader
        Dim xmlImportScript As XmlDocument
        Dim strErrorLogFileName As String
        Dim strRootPath As String

        Dim strImportScriptFileName_Full As String

        ' The first entry of the path list is taken as the root. The root is also where
        ' ErrorLog.txt is named below.
        strRootPath = SwFile.PathListGetPath(strPathList, 1)
        qLib = LoadQLibrary(strPathList, strError)
        ' Without the library nothing can be linked or generated, so the run stops before the
        ' script file is even looked up.
        If (qLib Is Nothing) Then GoTo ErrorExit

        'set up path list containing the "root directory of the import
        '"script", so filenames (xml, dtd,....) without extra path info can
        'be resolved
        strImportScriptFileName_Full = SwFile.PathListFindFile( _
          strImportScriptFileName, strPathList, False)
        ' PathListFindFile returns an empty string when no folder on the list holds the file.
        If (strImportScriptFileName_Full = "") Then
            strError = "Unable to find script file '" & strImportScriptFileName & "'"
            GoTo ErrorExit
        End If

        xrImportScript = New SwXmlReader
        ' The script is validated against SwImportScript.xsd, found through the calling assembly,
        ' so a malformed script fails here before any action runs.
        xmlImportScript = xrImportScript.LoadAndValidate( _
            strImportScriptFileName_Full, "SwImportScript.xsd", GetCallingAssembly, strError)
        If (xmlImportScript Is Nothing) Then
            strError = "Unable to load import script file '" & strImportScriptFileName_Full & "': " & strError
            GoTo ErrorExit
        End If

        ' ParseXml stops at the first bad <databases> or <actions> element and returns Nothing,
        ' with the loader's text in strError.
        impScript = ImportScript.ParseXml(xmlImportScript.DocumentElement, strError)
        If (impScript Is Nothing) Then
            strError = "There was an error loading script file '" & strImportScriptFileName_Full & "': " & strError
            GoTo ErrorExit
        End If

        ' The full path is stored so that the "Running Import Script" status message names the
        ' resolved file.
        impScript.ScriptFileName = strImportScriptFileName_Full

        ' Resolve links between actions and database tags
        ' and properly configure any and all QLibrary pointers
        strError = impScript.ResolveLinks(qLib, strPathList)
        If (strError <> "") Then
            strError = "There was an error in the import script file '" & strImportScriptFileName_Full & "': " & strError
            GoTo ErrorExit
        End If

        'operation have been started so show progress status
        frmStatus = New SwStatusForm
        frmStatus.Show()

        With (impParams)

            ' Associate QLibrary with ImportScriptParameters which will
            ' be passed to other library functions
            'qlib is the complete library
            .QLibrary = qLib
            'root path is the path wich contains the import script
            .RootPath = strRootPath
            'scriptpath contains the path to the import/script subdir
            .ScriptPath = Path.GetDirectoryName(strImportScriptFileName_Full)
            'pathlist is used to locate called scripts
            .PathList = SwFile.PathListAddPath(strPathList, .ScriptPath, False)
            ' Associate Status Form with ImportScriptParameters which will
            ' be passed to other library functions
            .StatusForm = frmStatus

            .Interactive = boolInteractive

            ' Pass server to execute script
            .Server = srvServer

        End With

        ' A False result means the errors are already in impParams.MessageList. The jump only
        ' skips the success dialog.
        If (impScript.ExecuteScript(impParams) = False) Then GoTo ErrorExit
        If (boolInteractive) Then MessageBox.Show("Import Script Completed successfully", "Import Script Complete")

' Success also falls through to here, so the cleanup and reporting below run on every path.
ErrorExit:
        If Not (frmStatus Is Nothing) Then
            frmStatus.Close()
            frmStatus = Nothing
        End If

        ' strError holds only setup failures such as a missing file or a link error. Action errors
        ' were logged into the message list as they happened.
        If (strError <> "") Then
            impParams.MessageList.Add(New SwMessage("Error running import script: " & strError, SwMessageType.swmsgError))
        End If

        If (impParams.MessageList.ErrorCount <> 0) Then
            If (boolInteractive) Then
                MessageBox.Show("There were errors running the Import Script", _
                "Error Running Import Script", MessageBoxButtons.OK, _
                          MessageBoxIcon.Exclamation)

            End If
        End If

        ' Interactive runs always show the message log, with or without errors. The file name
        ' passed is ErrorLog.txt under the root path.
        If (boolInteractive) Then
            strErrorLogFileName = strRootPath & "\ErrorLog.txt"
            impParams.MessageList.ShowMessageLog(strErrorLogFileName, "")
        End If

        Return impParams.MessageList

    End Function

    ''' <summary>
    ''' Builds an ImportScript from the document's root element. Child names are lower-cased before
    ''' matching, so &lt;Databases&gt; and &lt;databases&gt; both load, and unknown children are
    ''' skipped. The first loader that sets strError stops parsing and the result is Nothing. On
    ''' success strError is cleared, so no text is left over to be read as an error.
    ''' </summary>
    Public Shared Function ParseXml(ByVal xmlParent As XmlElement, ByRef strError As String) As ImportScript

        Dim strMessage As String = String.Empty
        Dim impScript As New ImportScript

        Dim xmlChild As XmlElement
        Dim strNodeName As String

        For Each xmlChild In GetChildElements(xmlParent)
            strNodeName = LCase(xmlChild.Name)
            Select Case strNodeName

                ' A repeated element replaces the collection loaded before it; the two are not
                ' merged.
                Case "databases"
                    impScript.Databases = SwDbConnectionCollection.LoadXml(xmlChild, strError)
                    If (strError <> "") Then GoTo ErrorExit

                Case "actions"
                    impScript.Actions = ImportScriptActionCollection.ParseXml(xmlChild, strError)
                    If (strError <> "") Then GoTo ErrorExit

                Case Else
            End Select
        Next

        strError = ""
        Return impScript

ErrorExit:
        Return Nothing

    End Function

    ''' <summary>
    ''' Binds names in the parsed script to objects. Every database gets the search path list. An
    ''' action's file name becomes a full path when it is found. Database tags become connections,
    ''' and a class name becomes a QLibrary class with each import field tied to its property.
    ''' Unlike the parser, this does not stop at the first problem: each unknown tag adds one line
    ''' to the returned text, so an empty string means every tag linked.
    ''' </summary>
    Public Function ResolveLinks( _
      ByVal qlibLibrary As QLibrary, _
          ByVal strPathList As String _
        ) As String

        Dim strError As String = String.Empty
        Dim dbc As SwDbConnection
        Dim isa As ImportScriptAction
        Dim isf As ImportScriptField

        For Each dbc In Databases
            dbc.PathList = strPathList
        Next

        For Each isa In Actions

            ' FileName is replaced by the search result when the file is found, so later code sees the full path.
            Dim strFoundFileName As String = SwFile.PathListFindFile(isa.FileName, strPathList, False)
            ' A file that is not found keeps its name as written. The include action searches
            ' again with its own path list and reports the miss at that point.
            If (strFoundFileName <> "") Then isa.FileName = strFoundFileName

            ' An empty tag means the action uses no query database, so no lookup is made and no
            ' error is raised.
            If (isa.QueryDbTag <> "") Then
                isa.QueryDb = Databases.Item(isa.QueryDbTag)
                If (isa.QueryDb Is Nothing) Then
                    strError &= "Error linking action '" & isa.Tag & "'.  Cannot find database tag named '" & isa.QueryDbTag & "'" & vbNewLine
                End If
            End If

            If (isa.DatabaseTag <> "") Then
                isa.Database = Databases.Item(isa.DatabaseTag)
                If (isa.Database Is Nothing) Then
                    strError &= "Error linking action '" & isa.Tag & "'.  Cannot find database tag named '" & isa.DatabaseTag & "'" & vbNewLine
                End If
            End If

            ' An unknown class name leaves QLibClass as Nothing without raising an error here.
            ' createtable, importrecords and addpropertyvalues report it when they run.
            If (isa.ClassName <> "") Then
                isa.QLibClass = qlibLibrary.Classes.Item(isa.ClassName)
                ' A field whose name matches no property gets Nothing here.
                ' ExecuteActionImportRecords resolves the fields again and logs those names as
                ' errors.
                If Not (isa.QLibClass Is Nothing) And Not (isa.ImportFields Is Nothing) Then
                    For Each isf In isa.ImportFields
                        isf.QLibProperty = isa.QLibClass.Properties.Item(isf.DestinationFieldName)
                    Next
                End If
            End If

        Next

        Return strError

    End Function

    ''' <summary>
    ''' Names the enum field index table for a destination table. For example, "Parts" gives
    ''' "_Parts_FieldIndex".
    ''' </summary>
    Private Function GetFieldIndexTableName(ByVal strTableName As String) As String
        Return "_" & strTableName & "_FieldIndex"
    End Function

    ''' <summary>
    ''' Names the companion table that holds the allowed values of each enum field, keyed by the
    ''' FieldID stored in the index table. For example, "Parts" gives "_Parts_PropertyValues".
    ''' </summary>
    Private Function GetPropertyValuesTableName(ByVal strTableName As String) As String
        Return "_" & strTableName & "_PropertyValues"
    End Function

    ''' <summary>
    ''' Runs the actions in order using a 1-based index that an if action may move forward to skip a
    ''' block. Each helper returns error text, and non-empty text ends the loop. importrecords
    ''' instead logs its own errors and returns False. The result is True only when the message list
    ''' holds no errors, so an error logged by any helper also gives False, even one whose action
    ''' went on.
    ''' </summary>
    Public Function ExecuteScript(ByVal isParams As ImportScriptParameters) As Boolean

        Dim strError As String = ""
        Dim impAction As ImportScriptAction = Nothing
        Dim vExpr As SwVariant
        Dim intCount As Integer
        Dim intCount1 As Integer
        Dim intCount2 As Integer
        Dim strOutputFileName As String
        Dim strUploadFileName As String
        Dim bNewValue As Boolean

        ' Without a QLibrary no class, table or property value can be resolved, so the whole
        ' script is refused.
        If (isParams Is Nothing) OrElse _
           (isParams.QLibrary Is Nothing) Then

            strError = "Execute Script Parameters not configured properly"

        Else
            isParams.MessageList.Add(New SwMessage( _
                "Running Import Script '" & ScriptFileName & "'", SwMessageType.swmsgStatus))

            ' Indents this script's messages by one level. The level is restored after the loop,
            ' so nested includes step in and back out again.
            isParams.MessageList.IndentLevel += 1

            If Not (Actions Is Nothing) Then

                For intCount = 1 To Actions.Count

                    ' The index is declared outside the loop, so the if branch below can move it
                    ' forward and the For continues from the new position.
                    impAction = Actions.Item(intCount)

                    isParams.MessageList.Add(Nothing)
                    isParams.MessageList.Add(New SwMessage( _
                        "Executing action '" & impAction.Tag & "': " & _
                        impAction.Message, _
                        SwMessageType.swmsgStatus))

                    If Not (isParams.StatusForm Is Nothing) Then
                        ' For example, the message "Loading parts" shows as "Loading parts...",
                        ' and an empty message adds nothing.
                        isParams.StatusForm.StatusMessage = impAction.Message & _
                          CStr(IIf(impAction.Message <> String.Empty, "...", String.Empty))
                    End If

                    Select Case (impAction.Action.ToLower)

                        ' Sets error text so that the stop is logged as an error and the run
                        ' returns False.
                        Case "end"
                            strError = "Script Ended by <end> action"
                            Exit For

                        Case "confirm"

                            ' In non-interactive runs there is no prompt, and the variable keeps
                            ' whatever value it already had.
                            If isParams.Interactive Then
                                Select Case ( _
                                  MessageBox.Show( _
                                    impAction.Message, "Please Confirm", _
                                    MessageBoxButtons.YesNoCancel, _
                                    MessageBoxIcon.Question))
                                    Case DialogResult.Yes
                                        bNewValue = True
                                    Case DialogResult.No
                                        bNewValue = False
                                    ' For a Yes/No/Cancel box, closing the dialog also returns
                                    ' Cancel, so that aborts the script too.
                                    Case DialogResult.Cancel
                                        strError = "Script abored by user"
                                        Exit For
                                End Select

                                ' The answer is stored as a Boolean under the action's variable
                                ' name, where later expressions can test it.
                                ExecuteActionDoAssign(isParams, impAction.Variable, New SwVariant(bNewValue))

                            End If


                        Case "assign"

                            ' Evaluated against the symbol table that ExecuteActionDoAssign writes
                            ' to, so the expression can read values set by earlier assign and
                            ' confirm actions.
                            vExpr = SwExpression.Evaluate( _
                              impAction.Value, _
                              isParams.ExpressionEvaluateParameters)

                            ' An expression error comes back as an error variant, not an
                            ' exception. Its text becomes the action's error.
                            If vExpr.VariantType = SwVariantType.swTypeError Then
                                strError = "Error in expression: " & vExpr.ValString
                                Exit For
                            End If

                            ExecuteActionDoAssign(isParams, impAction.Variable, vExpr)

                        Case "if"

                            vExpr = SwExpression.Evaluate( _
                              impAction.Value, _
                              isParams.ExpressionEvaluateParameters)

                            If vExpr.VariantType = SwVariantType.swTypeError Then
                                strError = "Error in expression: " & vExpr.ValString
                                Exit For
                            End If

                            ' A true condition needs no jump: execution simply continues into the
                            ' block, and the matching endif does nothing.
                            If vExpr.CastTo(SwVariantType.swTypeBoolean).ValBoolean = False Then

                                ' If false, advance to index of "endif" or past end of script
                                intCount1 = 1 ' used to determine matching endif if imbedded if/endif blocks
                                ' Worked example: a false if at index 3 followed by if (4), endif
                                ' (5) and endif (6) moves the depth 1→2→1→0 and stops at 6, and
                                ' the For then moves on to 7. If the script runs out first, the
                                ' depth stays above 0 and the run fails.
                                While intCount < Actions.Count
                                    intCount += 1

                                    impAction = Actions(intCount)

                                    Select Case impAction.Action.ToLower

                                        Case "if"
                                            intCount1 += 1
                                        Case "endif"
                                            intCount1 -= 1
                                            If (intCount1 = 0) Then Exit While
                                    End Select

                                End While

                                ' The scan stops at Actions.Count, so an unmatched if is the only
                                ' way the depth can still be positive here.
                                If (intCount1 > 0) Then
                                    strError = "Missing <endif> statement at end of script"
                                    Exit For
                                End If

                            End If

                        Case "endif" '  Do nothing -- just a placemark

                        Case "goto"

                        Case "include"

                            ' Included scripts share the message indent scheme and return their
                            ' own failure as text, which stops this script too.
                            strError = ExecuteActionInclude(impAction, isParams)
                            If (strError <> "") Then Exit For

                        Case "selectdatabase"

                            ' The database must have been declared in <databases> and linked by
                            ' its tag. Only the reference changes; nothing is opened or created.
                            OutputDatabase = impAction.Database
                            If (OutputDatabase Is Nothing) Then
                                strError = "Database not specified for <selectdatabase> action"
                                Exit For
                            End If

                        Case "createdatabase"

                            strError = ExecuteActionCreateDatabase(impAction, isParams)
                            If (strError <> "") Then Exit For

                        Case "compactdatabase"

                            If (OutputDatabase Is Nothing) Then
                                strError = "Database not specified for <compactdatabase> action"
                                Exit For
                            End If
                            ' intCount1 and intCount2 are reused for the two sizes shown in the
                            ' message below. The if depth kept in intCount1 is only needed inside
                            ' an if action.
                            strError = OutputDatabase.Compact(intCount1, intCount2)
                            If (strError <> "") Then
                                strError = "Unable to compact database: " & strError
                                Exit For

                            Else
                                isParams.MessageList.Add(New SwMessage( _
                                                                 "Compacted database from " & Format(intCount1, "#,##0") & " to " & _
                                                                   Format(intCount2, "#,##0") & " bytes", SwMessageType.swmsgStatus), 1)

                            End If

                        Case "uploaddatabase"
                            ' The database and the server are both checked before any path is
                            ' built, so the upload needs a linked database tag and a server passed
                            ' in by the caller.
                            If impAction.Database Is Nothing Then
                                strError = "Database not specified for <uploaddatabase> action"
                                Exit For

                            ElseIf isParams.Server Is Nothing Then
                                strError = "Server object not specified for <uploaddatabase> action"
                                Exit For

                            Else
                                strOutputFileName = impAction.Database.FileName
                                ' The target is the server's FTP root, then the action's
                                ' destination folder, then the local file's name. For example,
                                ' root "ftp", PathDest "data" and file "out\parts.mdb" give
                                ' "ftp\data\parts.mdb".
                                strUploadFileName = isParams.Server.FtpDirRoot & "\" & impAction.PathDest & "\" & Path.GetFileName(strOutputFileName)
                                If (isParams.Server.FtpUpload(impAction.Database.FileName, strUploadFileName, strError) = False) Then
                                    strError = "Unable to upload '" & strOutputFileName & "' to Server FTP path" & strUploadFileName & " Directory: " & strError
                                    Exit For

                                Else
                                    isParams.MessageList.Add(New SwMessage( _
                                      "Uploaded '" & strOutputFileName & "' to Server FTP path '" & _
                                        strUploadFileName & "'", SwMessageType.swmsgStatus), 1)

                                End If

                            End If

                        Case "createtable"

                            strError = ExecuteActionCreateTable(impAction, isParams)
                            If (strError <> "") Then Exit For

                        Case "createprocedure"

                            strError = ExecuteActionCreateProcedure(impAction, isParams)
                            If (strError <> "") Then Exit For

                        Case "executequery"

                            strError = ExecuteActionExecuteQuery(impAction, isParams)
                            If (strError <> "") Then Exit For

                        Case "copytable"

                            strError = ExecuteActionCopyTable(impAction, isParams)
                            If (strError <> "") Then Exit For

                        Case "importrecords"

                            ' importrecords logs its own errors, so strError stays empty. Only the
                            ' final ErrorCount marks the failure, and the error line for this
                            ' action's tag is not added.
                            If Not (ExecuteActionImportRecords(impAction, isParams)) Then Exit For

                        Case "addpropertyvalues"

                            strError = ExecuteActionAddPropertyValues(impAction, isParams)
                            If (strError <> "") Then Exit For

                        Case "loadlookuptable"

                            strError = ExecuteActionLoadLookupTable(impAction, isParams)
                            If (strError <> "") Then Exit For

                        Case Else

                            ' Action names are compared in lower case, so any name outside the
                            ' list above stops the script.
                            strError = "Unknown action '" & impAction.Action & "'"
                            Exit For

                    End Select

                Next

            End If

        End If

        ' The failing action's tag prefixes the text, which is logged one level deeper than the
        ' current indent.
        If (strError <> "") Then
            strError = "Error running action '" & impAction.Tag & "': " & strError
            isParams.MessageList.Add(New SwMessage(strError, SwMessageType.swmsgError), 1)
        End If

        isParams.MessageList.IndentLevel -= 1

        Return (isParams.MessageList.ErrorCount = 0)

    End Function

    ''' <summary>
    ''' Stores a value in the expression symbol table under strVariableName. Any old entry is
    ''' removed first, so the name is present once and later expressions see the new value. An empty
    ''' name only logs a warning, which does not stop the script.
    ''' </summary>
    Private Function ExecuteActionDoAssign(ByVal isParams As ImportScriptParameters, _
      ByVal strVariableName As String, ByVal swvValue As SwVariant) As Boolean

        Dim swvcColl As SwVariantCollection


        If (strVariableName = "") Then
            isParams.MessageList.Add(New SwMessage("No variable name to assign value to specified", SwMessageType.swmsgWarning), 1)
            Return False
        End If

        swvcColl = isParams.ExpressionEvaluateParameters.SymbolTableVariantCollection
        If Not (swvcColl(strVariableName) Is Nothing) Then
            swvcColl.Remove(strVariableName)
        End If
        ' A clone of swvValue is stored here, not the variant that was passed in.
        swvcColl.Add(swvValue.Clone, strVariableName)
        Return True

    End Function

    ''' <summary>
    ''' Runs another script file as a nested step. The file is found on the caller's path list and
    ''' gets its own copy of the parameters, whose path list also holds the included file's folder.
    ''' It is parsed and linked like a top-level script and started with the caller's current output
    ''' database. Its messages are merged into the caller's list afterwards, and any returned text
    ''' stops the caller.
    ''' </summary>
    Private Function ExecuteActionInclude(ByVal impAction As ImportScriptAction, _
            ByVal isParams As ImportScriptParameters) As String

        Dim strError As String = String.Empty
        ' The copy has its own message list. Its messages are merged into the caller's list at a
        ' deeper indent once the include finishes.
        Dim isParams_Include As ImportScriptParameters = isParams.CopyForInclude()
        Dim strInputFileName As String
        Dim impInclude As ImportScript
        Dim xrImportScript As SwXmlReader
        Dim xmlImportScript As XmlDocument

        strInputFileName = PathListFindFile(impAction.FileName, _
          isParams.PathList, False)

        If (strInputFileName = "") Then
            strError = "Unable to find <include> script file '" & impAction.FileName & "'"
            ' A missing file returns at once, because there are no include messages to merge yet.
            GoTo ReturnError
        End If

        isParams_Include.ScriptPath = Path.GetDirectoryName(strInputFileName)
        isParams_Include.PathList = PathListAddPath(isParams.PathList, _
          isParams_Include.ScriptPath, False)

        xrImportScript = New SwXmlReader
        xmlImportScript = xrImportScript.LoadAndValidate( _
            strInputFileName, "SwImportScript.xsd", GetCallingAssembly, strError)
        If (xmlImportScript Is Nothing) Then
            strError = "Unable to load import script file '" & strInputFileName & "': " & strError
            GoTo ErrorExit
        End If

        impInclude = ImportScript.ParseXml(xmlImportScript.DocumentElement, strError)
        If (impInclude Is Nothing) Then
            strError = "There was an error loading script file '" & strInputFileName & "': " & strError
            GoTo ErrorExit
        End If

        impInclude.ScriptFileName = strInputFileName

        ' Resolve links between actions and database tags
        ' and properly configure any and all QLibrary pointers
        strError = impInclude.ResolveLinks(isParams_Include.QLibrary, _
          isParams_Include.PathList)
        If (strError <> "") Then
            strError = "There was an error in the import script file '" & strInputFileName & "': " & strError
            GoTo ErrorExit
        End If

        ' The included script starts on the caller's output database. A selectdatabase inside it
        ' changes only the included script's own field, because nothing is copied back afterwards.
        impInclude.OutputDatabase = Me.OutputDatabase

        ' A False result means the errors are already in the include's list, and the merge below
        ' carries them over.
        If (impInclude.ExecuteScript(isParams_Include) = False) Then GoTo ErrorExit

ErrorExit:
        If (strError <> "") Then
            isParams_Include.MessageList.Add(New SwMessage( _
                "Error running import script: " & strError, _
                SwMessageType.swmsgError))
        End If

        ' The included script's messages are merged one indent level deeper than the caller's
        ' current level. From here on, strError holds the merge result, and the include's own
        ' errors reach the caller through the merged messages and a short return value.
        strError = isParams.MessageList.AddList( _
            isParams_Include.MessageList, _
            isParams.MessageList.IndentLevel + 1 _
        )
        If (strError <> "") Then GoTo ReturnError
        ' The include's errors have been merged already. This short line only tells the caller's
        ' loop to stop.
        If (isParams_Include.MessageList.ErrorCount <> 0) Then
            strError = "The <include> script file '" & strInputFileName & "' did not complete"
        End If

ReturnError:
        Return strError

    End Function

    ''' <summary>
    ''' Makes the action's database the output database, creates it new and then writes the loaded
    ''' QLibrary into it, returning the first error text. The output database stays switched even
    ''' when creation fails.
    ''' </summary>
    Private Function ExecuteActionCreateDatabase(ByVal impAction As ImportScriptAction, _
      ByVal isParams As ImportScriptParameters) As String

        OutputDatabase = impAction.Database
        If (OutputDatabase Is Nothing) Then
            Return "Database not specified for <createdatabase> action"
        End If

        ' Otherwise, Database connection is set, so create new database
        ExecuteActionCreateDatabase = _
            OutputDatabase.CreateNew("", True)
        ' The library is saved only into a database that was created without error.
        If Not (ExecuteActionCreateDatabase = "") Then Exit Function

        ExecuteActionCreateDatabase = _
            isParams.QLibrary.SaveToDatabase(OutputDatabase)

    End Function

    ''' <summary>
    ''' Opens swDbConn as SwDbConnection.Open does, through the ODBC stand-in where there is one.
    ''' </summary>
    Private Shared Function DbOpen(ByVal swDbConn As SwDbConnection, ByRef strError As String) As SwDbCommand
        ' A Nothing connection gives error text instead of an exception, so callers treat an
        ' unlinked database tag like any other failed open.
        If swDbConn Is Nothing Then
            strError = "Database not specified"
            Return Nothing
        End If
        Return swDbConn.Open(strError)
    End Function

    ''' <summary>
    ''' Creates the destination table from the class's generated CREATE TABLE statement. On the same
    ''' open command it then adds company lookup queries and enum index tables when the class has
    ''' such properties. The connection is closed at ErrorExit on every path, because the two
    ''' helpers share it and do not close it.
    ''' </summary>
    Private Function ExecuteActionCreateTable(ByVal impAction As ImportScriptAction, _
      ByVal isParams As ImportScriptParameters) As String

        Dim strError As String = String.Empty
        Dim cmd As SwDbCommand = Nothing
        Dim query As String

        If (impAction.QLibClass Is Nothing) Then
            strError = "Unknown or unspecified class '" & impAction.ClassName & "' in <createtable> action"
            GoTo ErrorExit

        End If

        ' TableDest becomes the table name in the generated SQL, so one class can back several
        ' differently named tables.
        query = impAction.QLibClass.SqlCreateTable( _
            impAction.TableDest)
        If (query = "") Then
            strError = "Unable to generate Sql CREATE TABLE for class '" & _
              impAction.ClassName & "'"
            GoTo ErrorExit
        End If

        ' The table is created in the output database, so selectdatabase or createdatabase must
        ' have run first.
        cmd = DbOpen(OutputDatabase, strError)
        If (cmd Is Nothing) Then GoTo ErrorExit

        cmd.ExecuteNonQuery(query, strError)
        If (strError <> "") Then GoTo ErrorExit

        If (impAction.QLibClass.Properties.AnyCompanies()) Then
            strError = ExecuteActionCreateTableCompanyQueries(impAction, isParams, cmd)
            If (strError <> "") Then GoTo ErrorExit
        End If

        ' This is where enum properties get the FieldID numbers that addpropertyvalues later uses
        ' as the key for their values.
        If (impAction.QLibClass.Properties.AnyEnums()) Then
            strError = ExecuteActionCreateTableIndexes(impAction, isParams, cmd)
            If (strError <> "") Then GoTo ErrorExit
        End If

ErrorExit:
        If Not (cmd Is Nothing) Then
            If Not (cmd.DbCmd.Connection.State = ConnectionState.Closed) Then
                cmd.DbCmd.Connection.Close()
            End If
        End If

        Return strError

    End Function

    ''' <summary>
    ''' Saves the action's SQL in the output database as a stored query named by TableDest. The
    ''' connection is closed afterwards whether or not the save succeeded.
    ''' </summary>
    Private Function ExecuteActionCreateProcedure(ByVal impAction As ImportScriptAction, _
      ByVal isParams As ImportScriptParameters) As String

        Dim cmd As SwDbCommand
        Dim strError As String = String.Empty

        cmd = DbOpen(OutputDatabase, strError)
        If (cmd Is Nothing) Then
            GoTo ErrorExit
        End If

        cmd.CreateProcedure( _
            impAction.TableDest, _
            impAction.QuerySql, _
            strError)

        If (strError <> "") Then GoTo ErrorExit

ErrorExit:
        If Not (cmd Is Nothing) Then
            If Not (cmd.DbCmd.Connection.State = ConnectionState.Closed) Then _
              cmd.DbCmd.Connection.Close()
        End If

        Return strError

    End Function

    ''' <summary>
    ''' For each company property, builds two named queries on the destination table: a _uniq query
    ''' of the distinct non-empty codes, and an _inuse query that joins those codes to the Companies
    ''' table. For example, table "Parts" and property "Mfr" give qryParts_Mfr_uniq and
    ''' qryParts_Mfr_inuse. The first failing CreateProcedure ends the loop, and its text is
    ''' returned.
    ''' </summary>
    Private Function ExecuteActionCreateTableCompanyQueries(ByVal impAction As ImportScriptAction, _
      ByVal isParams As ImportScriptParameters, ByVal cmd As SwDbCommand) As String

        Dim strError As String = String.Empty
        Dim qLibProp As QLibProperty
        Dim strTableSource As String
        Dim strQLibPropertyName As String
        Dim strQueryNameUniq As String
        Dim strQueryNameInUse As String
        Dim strQuery As String

        For Each qLibProp In impAction.QLibClass.Properties

            If (qLibProp.IsCompany) Then
                strTableSource = impAction.TableDest
                strQLibPropertyName = qLibProp.PropertyName
                strQueryNameUniq = "qry" & strTableSource & "_" & strQLibPropertyName & "_uniq"
                strQuery = "SELECT DISTINCT [" & _
                  strTableSource & "].[" & _
                  strQLibPropertyName & _
                  "] FROM [" & strTableSource & _
                  "] WHERE [" & strTableSource & "].[" & _
                  strQLibPropertyName & "] <> ''"

                cmd.CreateProcedure(strQueryNameUniq, strQuery, strError)
                If (strError <> "") Then Exit For

                strQueryNameInUse = "qry" & strTableSource & "_" & strQLibPropertyName & "_inuse"
                ' The _inuse query selects from the _uniq query by name, so the _uniq query has to
                ' exist first.
                strQuery = "SELECT [Companies].[PartDBCompanyCode] AS CompanyCode, " & _
                  "[Companies].[CompanyName] AS CompanyName " & _
                  "FROM " & strQueryNameUniq & _
                  " LEFT JOIN " & _
                  "Companies ON " & strQueryNameUniq & ".[" & strQLibPropertyName & "] = " & _
                  "[Companies].[PartDBCompanyCode] "

                ' When both the Mfg and Vendor bits are set, only the Mfg filter is added, because
                ' the Vendor test is an ElseIf. With neither bit set, no WHERE clause is added.
                If (qLibProp.CompanyTypes <> QLibPropertyCompanyTypes.None) Then
                    If ((qLibProp.CompanyTypes And QLibPropertyCompanyTypes.Mfg) > 0) Then
                        strQuery &= " WHERE [Companies].IsMfg = True"
                    ElseIf ((qLibProp.CompanyTypes And QLibPropertyCompanyTypes.Vendor) > 0) Then
                        strQuery &= " WHERE [Companies].IsVendor = True"
                    End If
                End If

                cmd.CreateProcedure(strQueryNameInUse, strQuery, strError)
                If (strError <> "") Then Exit For

            End If
        Next

        Return strError

    End Function

    ''' <summary>
    ''' Creates the field index table and the property values table for the destination. It then
    ''' numbers the class's enum properties 1, 2, 3... in collection order, records each number in
    ''' FieldID and in the index table, and seeds one blank value row per field. Enum properties
    ''' whose parent is the root class also get _uniq and _inuse queries. The shared command stays
    ''' open for the caller to close.
    ''' </summary>
    Private Function ExecuteActionCreateTableIndexes(ByVal impAction As ImportScriptAction, _
      ByVal isParams As ImportScriptParameters, ByVal cmd As SwDbCommand) As String

        Dim i As Integer
        Dim strError As String = String.Empty
        Dim strFieldIndexTableName As String = GetFieldIndexTableName(impAction.TableDest)
        Dim strPVTableName As String
        Dim strQuery As String

        strQuery = "CREATE TABLE [" & strFieldIndexTableName & "] (FieldName VARCHAR(40), FieldID INTEGER)"
        cmd.ExecuteNonQuery(strQuery, strError)
        If (strError <> "") Then GoTo ErrorExit

        strPVTableName = GetPropertyValuesTableName(impAction.TableDest)
        strQuery = "CREATE TABLE [" & strPVTableName & "] (FieldID INTEGER, PropertyValue VARCHAR(25), PropertyText VARCHAR(50))"
        cmd.ExecuteNonQuery(strQuery, strError)
        If (strError <> "") Then GoTo ErrorExit

        Dim qLibProp As QLibProperty
        Dim strFieldName As String
        Dim strQueryNameUniq As String
        Dim strQueryNameInUse As String
        Dim strTableSource As String

        For Each qLibProp In impAction.QLibClass.Properties


            If (qLibProp.IsEnum) Then
                ' i starts at 0, so the first enum property gets FieldID 1.
                i += 1

                qLibProp.FieldID = i

                strQuery = "INSERT INTO [" & strFieldIndexTableName & "] (FieldName, FieldID) VALUES ('" & _
                    Replace(qLibProp.PropertyName, "'", "''") & "', " & i.ToString & ")"
                cmd.ExecuteNonQuery(strQuery, strError)
                If (strError <> "") Then GoTo ErrorExit

                ' Every enum field starts with one row whose value and text are both empty, before
                ' any real values are added.
                strQuery = "INSERT INTO [" & strPVTableName & "] (FieldID, PropertyValue, PropertyText) VALUES (" & _
                    i.ToString & ", '', '')"
                cmd.ExecuteNonQuery(strQuery, strError)
                If (strError <> "") Then GoTo ErrorExit

                ' Only properties that belong directly to the root class get the _uniq and _inuse
                ' queries. Enum properties of other classes get just their index and blank value
                ' rows.
                If (qLibProp.ParentClass.IsRootClass) Then
                    strTableSource = impAction.TableDest
                    strFieldName = qLibProp.PropertyName
                    strQueryNameUniq = "qry" & strTableSource & "_" & strFieldName & "_uniq"
                    strQuery = "SELECT DISTINCT [" & _
                      strTableSource & "].[" & _
                      strFieldName & _
                      "] FROM [" & strTableSource & _
                      "] WHERE [" & strTableSource & "].[" & _
                      strFieldName & "] <> ''"

                    cmd.CreateProcedure(strQueryNameUniq, strQuery, strError)
                    If (strError <> "") Then GoTo ErrorExit

                    strQueryNameInUse = "qry" & strTableSource & "_" & strFieldName & "_inuse"
                    Dim strPVQuery As String = GetPropertyValuesTableName(strTableSource)
                    ' The _inuse query keeps only rows with this field's FieldID, because all enum
                    ' fields of the table share one property values table.
                    strQuery = "SELECT [" & strPVQuery & _
                    "].PropertyValue, [" & strPVQuery & "].PropertyText " & _
                    "FROM [" & strQueryNameUniq & "] LEFT JOIN [" & strPVQuery & "] ON [" & _
                    strQueryNameUniq & "].[" & strFieldName & _
                    "] = [" & strPVQuery & "].PropertyValue WHERE ((([" & strPVQuery & _
                    "].FieldID) = " & qLibProp.FieldID.ToString & "))"

                    cmd.CreateProcedure(strQueryNameInUse, strQuery, strError)
                    If (strError <> "") Then GoTo ErrorExit
                End If

            End If
        Next

ErrorExit:
        Return strError

    End Function

    ''' <summary>
    ''' Runs the action's SQL on the query database, not the output database, and logs the number of
    ''' rows affected. The failure message quotes the SQL.
    ''' </summary>
    Private Function ExecuteActionExecuteQuery(ByVal impAction As ImportScriptAction, _
      ByVal isParams As ImportScriptParameters) As String

        Dim rowsAffected As Integer
        Dim strError As String = String.Empty
        Dim cmd As SwDbCommand

        cmd = DbOpen(impAction.QueryDb, strError)
        If (cmd Is Nothing) Then
            GoTo ErrorExit
        End If

        rowsAffected = cmd.ExecuteNonQuery(impAction.QuerySql, strError)
        If (strError <> "") Then
            strError = "Unable to execute query: " & strError & _
              "  {SQL=" & impAction.QuerySql & "}"
            GoTo ErrorExit
        End If

        ' If we made it here, the query was executed successfully
        isParams.MessageList.Add(New SwMessage( _
                    rowsAffected.ToString & _
                    " Rows Affected", SwMessageType.swmsgStatus), 1)

ErrorExit:

        If Not (cmd Is Nothing) Then _
          If Not (cmd.DbCmd.Connection.State = ConnectionState.Closed) Then _
          cmd.DbCmd.Connection.Close()

        Return strError

    End Function

    ''' <summary>
    ''' Copies query results into a new table in the output database. It splices an INTO ... IN
    ''' clause in front of the query's FROM and runs the result on the query database. For example,
    ''' "SELECT a, b FROM T" with destination "Copy" and output file "out.mdb" finds FROM at
    ''' position 13 and runs "SELECT a, b  INTO Copy IN 'out.mdb' FROM T".
    ''' </summary>
    Private Function ExecuteActionCopyTable(ByVal impAction As ImportScriptAction, _
      ByVal isParams As ImportScriptParameters) As String

        Dim pos As Integer
        Dim strQuerySql As String
        Dim strError As String = String.Empty
        Dim cmdDest As SwDbCommand = Nothing
        Dim cmdSource As SwDbCommand = Nothing
        Dim strNewSql As String
        Dim rowsAffected As Integer
        Dim strIntoClause As String

        cmdDest = DbOpen(OutputDatabase, strError)
        If (strError <> "") Then
            GoTo ErrorExit
        End If

        ' Drop table if it exists
        strNewSql = "DROP TABLE [" & impAction.TableDest & "]"
        ' The table is dropped first because SELECT INTO creates the destination table.
        cmdDest.ExecuteNonQuery(strNewSql, strError)
        ' No error checking here -- if the table does not exist, report no error

        ' Otherwise, look for "FROM" clause.  If exists, slice in "INTO" 
        ' clause, execute query, and report rows affected
        strQuerySql = impAction.QuerySql
        ' The search runs on an upper-cased copy, so "from" and "From" are found as well. InStr is
        ' 1-based and returns the first match, or 0 when there is none.
        pos = InStr(strQuerySql.ToUpper, "FROM")
        If (pos = 0) Then
            strError = "Cannot copy table: Unable to find FROM clause in query " & _
              " {SQL=" & impAction.QuerySql & "}"
            GoTo ErrorExit
        End If

        strIntoClause = "INTO " & impAction.TableDest & " IN '" & _
          OutputDatabase.FileName & "'"

        ' Left takes the text before FROM and Mid takes everything from FROM onward, so the
        ' original FROM clause follows the inserted INTO clause unchanged.
        strNewSql = Left(strQuerySql, pos - 1) & _
          " " & strIntoClause & " " & _
          Mid(strQuerySql, pos)

        cmdSource = DbOpen(impAction.QueryDb, strError)
        If (cmdSource Is Nothing) Then
            GoTo ErrorExit
        End If

        rowsAffected = cmdSource.ExecuteNonQuery(strNewSql, strError)
        If (strError <> "") Then

            strError = "Unable to copy table: " & strError & "  {SQL=" & impAction.QuerySql & "}"
            GoTo ErrorExit

        End If

        ' If we made it here, then the table was created 
        isParams.MessageList.Add(New SwMessage(rowsAffected.ToString & " Rows Affected", SwMessageType.swmsgStatus), 1)

ErrorExit:

        If Not (cmdSource Is Nothing) Then _
          If Not (cmdSource.DbCmd.Connection.State = ConnectionState.Closed) Then _
            cmdSource.DbCmd.Connection.Close()

        ' Both connections are closed on every path, the source connection first.
        If Not (cmdDest Is Nothing) Then _
          If Not (cmdDest.DbCmd.Connection.State = ConnectionState.Closed) Then _
            cmdDest.DbCmd.Connection.Close()

        Return strError

    End Function

    ''' <summary>
    ''' Imports the query database's rows into the destination table with one statement per row:
    ''' INSERT by default, or UPDATE or DELETE matched on the fields marked IsKeyField. Field
    ''' properties and constants are prepared once, and the source query is read into a DataTable.
    ''' Each row is then trimmed, exposed to expressions, turned into SQL by ImportRecordsSqlValues
    ''' and run on the output database. Errors are logged here, and the result is True only if the
    ''' message list has no errors.
    ''' </summary>
    Private Function ExecuteActionImportRecords(ByVal impAction As ImportScriptAction, _
      ByVal isParams As ImportScriptParameters) As Boolean

        Dim cmdDest As SwDbCommand = Nothing
        Dim cmdSource As SwDbCommand = Nothing
        Dim dtSource As System.Data.DataTable
        Dim arrDestinationStringColumnIndices As ArrayList
        Dim strSql As String = String.Empty
        Dim strError As String = String.Empty
        Dim intRecordCount As Integer
        Dim dtmStartTime As DateTime = DateTime.Now
        Dim impRecWarnings As ImportRecordsWarningCollection
        Dim rowsAffected As Integer
        Dim strSqlFieldList As String
        Dim strSqlValue As String
        Dim isf As ImportScriptField
        Dim qp As QLibProperty
        Dim strSqlValues As String
        Dim dr As DataRow
        Dim intIndex As Integer
        Dim str As String

        If Not (isParams.StatusForm Is Nothing) Then
            isParams.StatusForm.StatusValue = 0
        End If

        If (impAction.QLibClass Is Nothing) Then
            strError = "Unknown or unspecified class '" & impAction.ClassName & "' in <importrecords> action"
            GoTo ErrorExit

        End If

        ' Resolve destiniation field values and expressions from
        ' title of destination field                          
        For Each isf In impAction.ImportFields

            ' Every unmatched destination name is logged before the check below stops the action,
            ' so a single run reports all of them.
            qp = impAction.QLibClass.Properties.Item(isf.DestinationFieldName)
            isf.QLibProperty = qp

            If (qp Is Nothing) Then
                isParams.MessageList.Add(New SwMessage( _
                    "The destination field '" & isf.DestinationFieldName & _
                    "' is not a property of class '" & impAction.ClassName & "'", SwMessageType.swmsgError), 1)

            ElseIf Not (isf.SourceValueConstant Is Nothing) Then

                str = String.Empty
                ' Each constant is cast once, before the row loop, to the property's type, size
                ' and decimal places, and every row reuses the result. A cast problem is only a
                ' warning.
                isf.SourceValueConstant = _
                    isf.SourceValueConstant.CastTo( _
                        qp.Type, _
                        str, _
                        qp.Size, _
                        qp.DecimalPlaces)

                If (str <> "") Then
                    isParams.MessageList.Add(New SwMessage( _
                        "Unable to cast constant value for field '" & isf.DestinationFieldName & _
                        "': " & str, _
                        SwMessageType.swmsgWarning), 1)
                End If
            End If

        Next


        ' Stops before any connection is opened when the field checks above logged an error.
        If (isParams.MessageList.ErrorCount > 0) Then GoTo ErrorExit

        ' Create Connection to Destination Database
        cmdDest = DbOpen(OutputDatabase, strError)
        If (cmdDest Is Nothing) Then GoTo ErrorExit

        ' Create Cursor to Source database
        cmdSource = DbOpen(impAction.QueryDb, strError)
        If (cmdSource Is Nothing) Then GoTo ErrorExit

        ' The whole source result is loaded into memory before the first row is written.
        dtSource = cmdSource.ExecuteDataTable(impAction.QuerySql, _
          "ImportRecordsSource", strError)
        If (dtSource Is Nothing) Then GoTo ErrorExit

        ' Build a list of string column indices from source database
        ' so we can trim string values in di.ColumnOrder loop below
        '    This helps determine the legitimacy of "blank" values in fields
        arrDestinationStringColumnIndices = New ArrayList
        For intIndex = 0 To dtSource.Columns.Count - 1
            If (dtSource.Columns(intIndex).DataType Is GetType(String)) Then
                arrDestinationStringColumnIndices.Add(intIndex)
            End If
        Next

        If Not (isParams.StatusForm Is Nothing) Then
            isParams.StatusForm.StatusMin = 0
            ' The progress bar runs from 0 to the number of source rows and moves forward once per
            ' row.
            isParams.StatusForm.StatusMax = dtSource.Rows.Count
            isParams.StatusForm.StatusValue = 0
        End If

        ' Only the head of the statement is fixed here. Each row appends its own values, or its
        ' SET list and WHERE clause, inside the loop.
        If (impAction.QueryType = ImportScriptAction.QueryTypes.Update) Then

            strSql = "UPDATE [" & impAction.TableDest & "] " & _
              "SET "

        ElseIf (impAction.QueryType = ImportScriptAction.QueryTypes.Delete) Then

            strSql = "DELETE FROM [" & impAction.TableDest & "] "

        Else

            ' Resolve Field List into SQL field list
            strSqlFieldList = ImportRecordsSqlFieldList(impAction)
            If (strSqlFieldList = "") Then
                strError = "No fields specified to import"
                GoTo ErrorExit
            End If

            ' For example, fields Id and Name give "INSERT INTO [Parts] ([Id], [Name]) VALUES (",
            ' which each row completes.
            strSql = "INSERT INTO [" & impAction.TableDest & "] (" & _
                  strSqlFieldList & ") VALUES ("
        End If


        If Not (isParams.StatusForm Is Nothing) Then
            ' Cancelling is enabled only while rows are being written. ErrorExit disables it
            ' again.
            isParams.StatusForm.StatusCancelEnabled = True
        End If


        impRecWarnings = New ImportRecordsWarningCollection

        rowsAffected = 0

        ' Loop through source database and process imports
        For Each dr In dtSource.Rows

            intRecordCount = intRecordCount + 1

            If Not (isParams.StatusForm Is Nothing) Then
                isParams.StatusForm.StatusValue = intRecordCount

                isParams.StatusForm.StatusMessage = _
                          impAction.Message & "... " & intRecordCount

                ' Cancel is checked once per row, and rows already written stay in the
                ' destination.
                If (isParams.StatusForm.StatusCancel) Then
                    strError = "Aborted by User"
                    GoTo ErrorExit
                End If
            End If

            ' Test for strings which need to be trimmed
            For Each intIndex In arrDestinationStringColumnIndices
                If Not (IsDBNull(dr.Item(intIndex))) Then
                    ' Trimming writes back into the DataRow, so expressions read the trimmed
                    ' value. Null values are left as DBNull.
                    dr.Item(intIndex) = CType(dr.Item(intIndex), String).Trim()
                End If
            Next

            ' Points the expression symbol table at the current row so field expressions can read
            ' its columns. ErrorExit clears it, so later actions never see a stale row.
            isParams.ExpressionEvaluateParameters.SymbolTableDataRow = dr

            strSqlValues = ImportRecordsSqlValues(impAction, _
                isParams.ExpressionEvaluateParameters, isParams, _
                impRecWarnings, strError)

            If (strError <> "") Then GoTo ErrorExit

            ' The fixed head plus this row's values makes one complete statement, which is rebuilt
            ' for each row.
            strSqlValue = strSql & strSqlValues

            If (impAction.QueryType = ImportScriptAction.QueryTypes.Update) Then
            ElseIf (impAction.QueryType = ImportScriptAction.QueryTypes.Delete) Then
            Else
                ' Only INSERT needs the closing parenthesis. UPDATE and DELETE end with the WHERE
                ' clause built for the row.
                strSqlValue &= ")"
            End If

            ' rowsAffected adds up the counts from every statement, while intRecordCount counts
            ' source rows. The two differ when an UPDATE or DELETE matches no row or several.
            rowsAffected += _
                cmdDest.ExecuteNonQuery(strSqlValue, strError)
            If (strError <> "") Then
                strError &= " (SQL: " & strSqlValue & ")"
                GoTo ErrorExit
            End If
        Next

        ' Emit export record warnings
        If (impRecWarnings.Count > 0) Then
            ' Bad lookup values are collected across all rows and reported once here, not once per
            ' row.
            impRecWarnings.EmitWarningMessages(isParams.MessageList)
        End If

        ' If we made it here, then all records were imported
        isParams.MessageList.Add(New SwMessage( _
            intRecordCount.ToString & " records imported in " & _
              DateDiff(DateInterval.Second, dtmStartTime, _
                DateTime.Now).ToString & " seconds.", _
            SwMessageType.swmsgStatus), 1)

        If (impAction.QueryType = ImportScriptAction.QueryTypes.Update) Then
            isParams.MessageList.Add(New SwMessage( _
                              rowsAffected.ToString & " records updated.", SwMessageType.swmsgStatus), 1)

        ElseIf (impAction.QueryType = ImportScriptAction.QueryTypes.Delete) Then
            isParams.MessageList.Add(New SwMessage( _
                              rowsAffected.ToString & " records deleted.", SwMessageType.swmsgStatus), 1)
        End If

ErrorExit:

        ' Cleared on every path, whether the import succeeded or failed.
        isParams.ExpressionEvaluateParameters.SymbolTableDataRow = Nothing

        If Not (cmdDest Is Nothing) Then _
          If Not (cmdDest.DbCmd.Connection.State = ConnectionState.Closed) Then _
          cmdDest.DbCmd.Connection.Close()

        If Not (cmdSource Is Nothing) Then _
          If Not (cmdSource.DbCmd.Connection.State = ConnectionState.Closed) Then _
          cmdSource.DbCmd.Connection.Close()

        If Not (isParams.StatusForm Is Nothing) Then
            isParams.StatusForm.StatusCancelEnabled = False
        End If

        ' The record number is the 1-based row being processed, or 0 when the failure came before
        ' the loop.
        If (strError <> "") Then
            isParams.MessageList.Add(New SwMessage( _
                "Unable to Import Records (at Record #" & intRecordCount.ToString & "): " & strError, _
                SwMessageType.swmsgError), 1)
        End If

        Return (isParams.MessageList.ErrorCount = 0)

    End Function

    ''' <summary>
    ''' Joins the destination names in ImportFields order as bracketed, comma-separated columns;
    ''' ImportRecordsSqlValues walks the same order for the VALUES list. For example, Id and Name
    ''' give "[Id], [Name]". A missing or empty field list gives an empty string, which the caller
    ''' treats as nothing to import.
    ''' </summary>
    Private Function ImportRecordsSqlFieldList(ByVal impAction As ImportScriptAction) As String

        Dim isf As ImportScriptField
        Dim strSqlFieldList As String = String.Empty
        Dim boolIsFirstField As Boolean

        If (impAction.ImportFields Is Nothing) OrElse _
         (impAction.ImportFields.Count = 0) Then Return String.Empty

        boolIsFirstField = False
        For Each isf In impAction.ImportFields
            ' The flag is set after the first name, so only the names after it get a leading
            ' comma.
            If (boolIsFirstField) Then
                strSqlFieldList &= ", "
            Else
                boolIsFirstField = True
            End If
            strSqlFieldList &= "[" & isf.DestinationFieldName & "]"
        Next

        Return strSqlFieldList

    End Function

    ''' <summary>
    ''' Builds one row's SQL tail from ImportFields, in order. Each value comes from
    ''' auto-calculation, from a constant, or from the field's source expression cast to the
    ''' property's type. Its SQL text goes into the VALUES list for INSERT, into SET for a non-key
    ''' field under UPDATE, or into WHERE for a key field. For example, UPDATE with key Id whose SQL
    ''' text is 5 and Name whose SQL text is 'x' gives "[Name] = 'x' WHERE [Id] = 5", and DELETE
    ''' gives " WHERE [Id] = 5".
    ''' </summary>
    Private Function ImportRecordsSqlValues( _
      ByVal impAction As ImportScriptAction, _
      ByVal exprParams As SwExpressionEvaluateParameters, _
      ByVal isParams As ImportScriptParameters, _
      ByVal impRecWarnings As ImportRecordsWarningCollection, _
      ByRef strError As String) As String

        Dim isf As ImportScriptField
        Dim qp As QLibProperty
        Dim strSqlValues As String = String.Empty
        Dim strSqlValue As String
        Dim vExpr As SwVariant
        Dim vwType As SwVariantWarningType
        Dim restr As String = String.Empty
        Dim strSqlWhereClause As String = String.Empty

        If (impAction.ImportFields Is Nothing) OrElse _
          (impAction.ImportFields.Count = 0) Then
            strError = "No fields specified"
            Return String.Empty
        End If

        ' A new output table is created for each row, so output values never carry over from the
        ' previous row.
        exprParams.SymbolTableOutputValues = New SwVariantCollection

        For Each isf In impAction.ImportFields

            qp = isf.QLibProperty

            ' Auto-calculated fields read the DestinationValue of their contained fields. That
            ' value belongs to this row only if those fields come earlier in ImportFields; fields
            ' listed later still hold the previous row's value.
            If (isf.AutoCalcValue) Then

                isf.DestinationValue = ImportRecordsAutoCalcField(impAction, isf, isParams)
                ' A property that is neither flags nor filter gives an error variant here, which
                ' stops the whole import.
                If (isf.DestinationValue.VariantType = SwVariantType.swTypeError) Then
                    strError = "Unable to calculate value for field '" & _
                      isf.DestinationFieldName & "': " & isf.DestinationValue.ValString
                    Return String.Empty
                End If

                strSqlValue = isf.DestinationValue.ToSqlString

            ElseIf Not (isf.SourceValueConstant Is Nothing) Then

                ' The constant was already cast before the loop, so it is used as it stands for
                ' every row.
                strSqlValue = isf.SourceValueConstant.ToSqlString()
                isf.DestinationValue = isf.SourceValueConstant

            Else

                vExpr = isf.SourceValueExpression.Evaluate(exprParams)

                If (vExpr.VariantType = SwVariantType.swTypeError) Then
                    strError = "Unable to evaluate expression for field '" & _
                      isf.DestinationFieldName & "': " & vExpr.ValString
                    Return String.Empty
                End If

                vwType = vExpr.WarningType

                ' A lookup miss is not an error. The value is still written, and the miss is
                ' collected for the summary warnings.
                If (vwType = SwVariantWarningType.swVariantWarningBadLookupValue) Then
                    impRecWarnings.AddBadValueWarning( _
                        isf.DestinationFieldName, vExpr.WarningInfo.LookupValueNotFound)
                End If

                restr = String.Empty
                ' A cast problem is logged as a warning on every row where it occurs, and the row
                ' is still written with the cast result.
                vExpr = vExpr.CastTo(qp.Type, _
                        restr, _
                        qp.Size, _
                        qp.DecimalPlaces)

                If (restr <> "") Then
                    isParams.MessageList.Add(New SwMessage( _
                        "Unable to cast value for field '" & isf.DestinationFieldName & _
                        "': " & restr, _
                        SwMessageType.swmsgWarning), 1)
                End If

                strSqlValue = vExpr.ToSqlString
                isf.DestinationValue = vExpr
            End If

            ' Under DELETE, non-key fields are still evaluated and stored, but they add nothing to
            ' the SQL.
            If (impAction.QueryType = ImportScriptAction.QueryTypes.Update Or impAction.QueryType = ImportScriptAction.QueryTypes.Delete) Then
                If (isf.IsKeyField) Then
                    ' Several key fields are joined with AND, for example "[A] = 1 AND [B] = 'x'".
                    If Not (strSqlWhereClause = "") Then strSqlWhereClause &= " AND "
                    strSqlWhereClause &= "[" & isf.DestinationFieldName & "] = " & strSqlValue
                Else
                    If (impAction.QueryType = ImportScriptAction.QueryTypes.Update) Then
                        If (strSqlValues <> String.Empty) Then strSqlValues &= ", "
                        strSqlValues += "[" & isf.DestinationFieldName & "] = " & strSqlValue
                    End If
                End If
            Else
                If (strSqlValues <> String.Empty) Then strSqlValues &= ", "
                strSqlValues += strSqlValue
            End If

            ' Added after the SQL text is built, so this field's value is in the output table for
            ' the fields that follow it in the same row.
            exprParams.SymbolTableOutputValues.Add(isf.DestinationValue, isf.DestinationFieldName)

        Next

        If (impAction.QueryType = ImportScriptAction.QueryTypes.Update Or impAction.QueryType = ImportScriptAction.QueryTypes.Delete) Then
            strSqlValues += " WHERE " & strSqlWhereClause
        End If

        Return strSqlValues

    End Function

    ''' <summary>
    ''' Derives the value of a flags or filter property from the DestinationValue of the import
    ''' fields that match its contained properties by name. Any other property gives an error
    ''' variant, which stops the row.
    ''' </summary>
    Private Function ImportRecordsAutoCalcField( _
    ByVal impAction As ImportScriptAction, _
    ByVal impField As ImportScriptField, _
    ByVal isParams As ImportScriptParameters _
    ) As SwVariant

        Dim qp As QLibProperty = impField.QLibProperty
        Dim intIndex As Integer
        Dim qpContained As QLibProperty
        Dim impFieldContained As ImportScriptField
        Dim vExpr As SwVariant
        Dim intValue As Integer
        Dim strValue As String = String.Empty


        ' Example: contained properties A, B and C with values True, False and True set bit
        ' positions 1 and 3, as SwInteger.SetBit numbers them. A contained property with no import
        ' field or no value leaves its bit clear but still takes a position.
        If (qp.IsFlags) Then

            ' Calculate integer value from Yes-No values
            If (qp.ContainedProperties Is Nothing) Then
                Return New SwVariant(0)
            Else
                For Each qpContained In qp.ContainedProperties
                    intIndex += 1
                    impFieldContained = impAction.ImportFields(qpContained.PropertyName)
                    If Not (impFieldContained Is Nothing) Then
                        vExpr = impFieldContained.DestinationValue
                        If Not (vExpr Is Nothing) Then
                            If (vExpr.CastTo(SwVariantType.swTypeBoolean).ValBoolean) Then
                                intValue = SwInteger.SetBit(intValue, intIndex, True)
                            End If
                        End If
                    End If
                Next

                ' With no contained property true, the result is 0.
                Return New SwVariant(intValue)

            End If

        ElseIf (qp.IsFilter) Then

            ' Concatenating string of 36-character hex values representing
            ' integer values of fieldIDs
            If (qp.ContainedProperties Is Nothing) Then
                Return New SwVariant(String.Empty)
            Else
                ' Each contained property adds one piece, in order, and "0" is appended for a
                ' missing field or value. For example, if A and C are present and B is missing,
                ' the result is StrHex36(A) & "0" & StrHex36(C).
                For Each qpContained In qp.ContainedProperties
                    impFieldContained = impAction.ImportFields(qpContained.PropertyName)
                    If Not (impFieldContained Is Nothing) Then
                        vExpr = impFieldContained.DestinationValue
                        If Not (vExpr Is Nothing) Then
                            intValue = _
                              vExpr.CastTo(SwVariantType.swTypeInteger).ValInteger
                            strValue &= SwString.StrHex36(intValue)
                        Else
                            strValue &= "0"
                        End If
                    Else
                        strValue &= "0"
                    End If
                Next
                Return New SwVariant(strValue)
            End If


        Else

            Return New SwVariant(SwVariantType.swTypeError, "Not an auto-calculating field")

        End If

    End Function

    ''' <summary>
    ''' Adds allowed values for an enum property to the destination's _PropertyValues table, keyed
    ''' by the property's FieldID. Values listed in the action are added first; then, when a query
    ''' database is linked, values come from a query. The "single" format (or none) inserts the
    ''' PropertyValue and PropertyText columns, and "multiple" passes the rows to
    ''' ExecuteActionAddPropertyValuesDbQueryMultiple. The count of added values is logged only when
    ''' the whole action succeeds.
    ''' </summary>
    Private Function ExecuteActionAddPropertyValues(ByVal impAction As ImportScriptAction, _
      ByVal isParams As ImportScriptParameters) As String

        Dim cmdDest As SwDbCommand = Nothing
        Dim cmdSource As SwDbCommand = Nothing
        Dim strSQL As String = String.Empty
        Dim strError As String = String.Empty
        Dim intValuesAdded As Integer
        Dim qLibProp As QLibProperty = Nothing
        Dim qlbValue As QLibPropertyValue
        Dim qpval As QLibPropertyValue
        Dim dtPropertyValues As DataTable
        Dim dr As DataRow
        Dim strTableDest As String = String.Empty
        Dim rowsAffected As Integer


        If Not (impAction.QLibClass Is Nothing) Then

            ' The property's FieldID is the key of every row inserted below. createtable assigns
            ' it when it numbers the enum fields.
            qLibProp = impAction.QLibClass.Properties.Item(impAction.PropertyName)
            If (qLibProp Is Nothing) Then
                strError = "Specified property '" & impAction.PropertyName & _
                    "' is not a property of class '" & impAction.ClassName & "'"
                GoTo ErrorExit
            End If

            ' The values go into the table derived from TableDest, for example
            ' "_Parts_PropertyValues" for "Parts".
            strTableDest = GetPropertyValuesTableName(impAction.TableDest)

        End If

        cmdDest = DbOpen(OutputDatabase, strError)
        If (cmdDest Is Nothing) Then GoTo ErrorExit

        ' The listed values and the query are independent sources, and one action may use both.
        If Not (impAction.PropertyValues Is Nothing) AndAlso _
           (impAction.PropertyValues.Count > 0) Then

            If (impAction.QLibClass Is Nothing) Then
                strError = "Unknown or unspecified class '" & impAction.ClassName & "' in <addpropertyvalues> action"
                GoTo ErrorExit
            End If

            If (impAction.QLibClass.IsRootClass) Then
                For Each qlbValue In impAction.PropertyValues
                    strSQL = "INSERT INTO [" & strTableDest & "] " & _
                      "(FieldID, PropertyValue, PropertyText) VALUES (" & _
                      qLibProp.FieldID & ", " & _
                      SwString.StrSqlTrim(qlbValue.PropertyValue) & ", " & _
                      SwString.StrSqlTrim(qlbValue.PropertyText) & ")"

                    cmdDest.ExecuteNonQuery(strSQL, strError)
                    If (strError <> "") Then GoTo ErrorExit

                    intValuesAdded += 1

                Next
            Else


                For Each qpval In impAction.PropertyValues

                    strSQL = "INSERT INTO [" & strTableDest & "] " & _
                      "(FieldID, PropertyValue, PropertyText) VALUES (" & _
                      qLibProp.FieldID & ", " & _
                      SwString.StrSqlTrim(qpval.PropertyValue) & ", " & _
                      SwString.StrSqlTrim(qpval.PropertyText) & ")"

                    cmdDest.ExecuteNonQuery(strSQL, strError)
                    If (strError <> "") Then GoTo ErrorExit

                    intValuesAdded += 1

                Next


            End If

        End If


        ' Skipped when no query database is linked, so an action with only listed values ends
        ' after the inserts above.
        If Not (impAction.QueryDb Is Nothing) Then

            cmdSource = DbOpen(impAction.QueryDb, strError)
            If (cmdSource Is Nothing) Then GoTo ErrorExit

            dtPropertyValues = cmdSource.ExecuteDataTable(impAction.QuerySql, _
              "PropertyValues", strError)
            If (strError <> "") Then
                strError = "Unable to query database for property values: " & strError & _
                "  {SQL=" & impAction.QuerySql & "}"
                GoTo ErrorExit
            End If

            ' Format is matched exactly, so "Single" with a capital letter goes to Case Else.
            Select Case impAction.Format

                Case "", "single"

                    If (impAction.QLibClass Is Nothing) Then
                        strError = "Unknown or unspecified class '" & impAction.ClassName & "' in <addpropertyvalues> action"
                    ElseIf Not (dtPropertyValues.Columns.Contains("PropertyValue")) Then
                        strError = "Unable to load property values.  " & _
                          "The query does not contain a 'PropertyValue' column."
                    ElseIf Not (dtPropertyValues.Columns.Contains("PropertyText")) Then
                        strError = "Unable to load property values.  " & _
                          "The query does not contain a 'PropertyText' column."
                    End If

                    If (strError <> "") Then GoTo ErrorExit

                    ' Each row is inserted separately, and the first failing insert stops the
                    ' action.
                    For Each dr In dtPropertyValues.Rows
                        strSQL = "INSERT INTO [" & strTableDest & "] " & _
                        "(FieldID, PropertyValue, PropertyText) VALUES (" & _
                        qLibProp.FieldID & ", " & _
                        SwString.StrSqlTrim(dr.Item("PropertyValue")) & ", " & _
                         SwString.StrSqlTrim(dr.Item("PropertyText")) & ")"

                        cmdDest.ExecuteNonQuery(strSQL, strError)
                        If (strError <> "") Then GoTo ErrorExit

                        intValuesAdded += 1

                    Next


                Case "multiple"

                    rowsAffected = 0
                    strError = ExecuteActionAddPropertyValuesDbQueryMultiple( _
                      impAction, isParams, dtPropertyValues, cmdDest, rowsAffected)
                    If (strError <> "") Then GoTo ErrorExit
                    ' The helper counts its own inserts through a ByRef counter that starts at 0,
                    ' and the count is added to this action's total.
                    intValuesAdded += rowsAffected

                Case Else

                    strError = "Undefined 'format' attribute for <addpropertyvalue> action: '" & _
                      impAction.Format
                    GoTo ErrorExit

            End Select

        End If

ErrorExit:
        If Not (cmdDest Is Nothing) Then _
          If Not (cmdDest.DbCmd.Connection.State = ConnectionState.Closed) Then _
          cmdDest.DbCmd.Connection.Close()

        If Not (cmdSource Is Nothing) Then _
          If Not (cmdSource.DbCmd.Connection.State = ConnectionState.Closed) Then _
          cmdSource.DbCmd.Connection.Close()

        If (strError = String.Empty) Then
            isParams.MessageList.AddMessage( _
            intValuesAdded.ToString & " Property Values Added to Database", _
              SwMessageType.swmsgStatus, 1)
        End If

        Return strError

    End Function

    ''' <summary>
    ''' Inserts rows into _PropertyValues_Integer for the properties named by full name in each row,
    ''' so one query can supply values for many properties. All six listed columns must exist first.
    ''' Each SwDataRow getter is given 0 or an empty string as its fallback arguments.
    ''' </summary>
    Private Function ExecuteActionAddPropertyValuesDbQueryMultiple( _
      ByVal impAction As ImportScriptAction, _
      ByVal isParams As ImportScriptParameters, _
      ByVal dtPropertyValues As DataTable, _
      ByVal cmdDest As SwDbCommand, _
      ByRef intValuesAdded As Integer _
      ) As String

        Dim intFieldID As Integer
        Dim strSql As String
        Dim strError As String = String.Empty
        Dim dt As DataTable = dtPropertyValues
        Dim strFields As String
        Dim drCurrent As DataRow
        Dim strPropertyName As String
        Dim strPropertyNameCurrent As String
        Dim qp As QLibProperty

        strFields = SwDataTable.HasColumns(dt, _
            "PropertyNameFull", _
            "PropertyValue", _
            "PropertyDisplayText", _
            "PropertyDisplayOrder", _
            "MasterValueInteger", _
            "MasterValueString")

        ' HasColumns returns the names of the missing columns, so an empty result means all six
        ' are present.
        If (strFields <> "") Then
            strError = "Unable to load property values.  " & _
            "The query is missing the following columns: " & _
              strFields

        Else

            strPropertyName = String.Empty
            strPropertyNameCurrent = String.Empty
            For Each drCurrent In dtPropertyValues.Rows
                strPropertyName = SwDataRow.GetStringValue(drCurrent, "PropertyNameFull", "", "")

                ' The property is looked up only when the name changes, so rows sorted by
                ' PropertyNameFull need one lookup per property. For example, names A, A, B give
                ' two lookups. intFieldID starting at 0 forces a lookup on the first row.
                If (intFieldID = 0) OrElse _
                   (strPropertyName <> strPropertyNameCurrent) Then

                    qp = isParams.QLibrary.GetPropertyByFullName(strPropertyName)
                    If (qp Is Nothing) Then
                        strError = "The property name '" & strPropertyName & _
                          "' found in the database query cannot be found in the library."
                        GoTo ErrorExit
                    End If

                    ' These rows are keyed by PropertyID, not by the FieldID that the single
                    ' format uses.
                    intFieldID = qp.PropertyID
                End If

                ' Type is matched exactly. Any value other than "integer" or "string" stops the
                ' action.
                Select Case impAction.Type

                    Case "integer"

                        strSql = "INSERT INTO [_PropertyValues_Integer] " & _
                          "(PropertyID, PropertyValue, PropertyDisplayText, " & _
                          "PropertyDisplayOrder, " & _
                          "MasterValueInteger, MasterValueString) " & _
                          "VALUES (" & _
                          SwString.StrSqlParam(intFieldID, False) & _
                          SwString.StrSqlParam( _
                          SwDataRow.GetIntegerValue(drCurrent, "PropertyValue", 0, 0), False) & _
                          SwString.StrSqlParam( _
                          SwDataRow.GetStringValue(drCurrent, "PropertyDisplayText", "", ""), False) & _
                          SwString.StrSqlParam( _
                          SwDataRow.GetIntegerValue(drCurrent, "PropertyDisplayOrder", 0, 0), False) & _
                          SwString.StrSqlParam( _
                          SwDataRow.GetIntegerValue(drCurrent, "MasterValueInteger", 0, 0), False) & _
                          SwString.StrSqlParam( _
                          SwDataRow.GetStringValue(drCurrent, "MasterValueString", "", ""), True) & _
                          ")"

                        cmdDest.ExecuteNonQuery(strSql, strError)
                        If (strError <> "") Then GoTo ErrorExit
                        intValuesAdded += 1

                    Case "string"

                    Case Else

                        strError = ("Unknown 'type' attribute in <addpropertyvalues> action: '" & _
                          impAction.Type & "'")
                        GoTo ErrorExit

                End Select

            Next
        End If

ErrorExit:

        Return strError

    End Function

    ''' <summary>
    ''' Reads the query database's result into a DataTable and registers it as an SwLookupTable
    ''' under the TableDest name in the parameters' lookup tables. Nothing is written to a database.
    ''' Any error text from Add is returned as the action's error.
    ''' </summary>
    Private Function ExecuteActionLoadLookupTable(ByVal impAction As ImportScriptAction, _
      ByVal isParams As ImportScriptParameters) As String

        Dim strError As String = String.Empty
        Dim cmd As SwDbCommand
        Dim dt As DataTable
        Dim lkp As SwLookupTable

        cmd = DbOpen(impAction.QueryDb, strError)
        If (cmd Is Nothing) Then
            GoTo ErrorExit
        End If

        dt = cmd.ExecuteDataTable(impAction.QuerySql, _
          "PropertyValues", strError)
        If (strError <> "") Then
            strError = "Unable to query database to load lookup table: " & strError & _
            "  {SQL=" & impAction.QuerySql & "}"
            GoTo ErrorExit
        End If

        lkp = New SwLookupTable
        lkp.DataTable = dt
        ' TableDest serves here as the lookup table's name in the collection, not as a database
        ' table.
        strError = isParams.LookupTables.Add(lkp, impAction.TableDest)
        If (strError <> "") Then GoTo ErrorExit

        ' If we made it here, then table has been added to collection

ErrorExit:
        If Not (cmd Is Nothing) Then _
          If Not (cmd.DbCmd.Connection.State = ConnectionState.Closed) Then _
            cmd.DbCmd.Connection.Close()

        Return strError

    End Function

End Class
