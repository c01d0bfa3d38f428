' Turns ASD block dumps in several formats into a block database. The extension of the original
' file name picks a parser. Each of the three database-writing parsers copies an Access template
' into place when the target database is missing, clears the old block rows, fills Blocks and
' BlockAttributes (plus VeoGroups data for .BLK sources), and stamps the Parameters row with the
' device type and parser version. MZ2 and PEM binaries are first turned into text by an external
' converter program and then take the same path as MZ/PEM .TXT exports, while GCM/LCM logs and
' .BLK databases each have their own parser. All state travels in one BlockParserParameters
' object: the caller supplies file names and an optional progress bar, and the parsers fill
' FileContents, FileType, BlockCount and the two error strings. AnalyzeFile is the entry point;
' after a successful parse it checks for duplicate blocks and reclassifies GCM data that has no
' device block as LCM.
Option Explicit On 
Option Strict On

Imports System.Text.RegularExpressions
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Data

Namespace Node.Devices.Asd.AsdBlocks
Public Class PmAsdBlockParser
    ''' <summary>
    ''' Every parser that finishes writes this number into Parameters.VersionBlockParser, so a
    ''' database records which parser revision produced it.
    ''' </summary>
    Private Const VersionBlockParser As Int32 = 103
    ''' <summary>
    ''' States of the line-by-line MZ/PEM text parser: a block header line is followed by a
    ''' -Parameters- or -Inputs- heading, then by &lt;NAME&gt; value lines, and a blank line returns
    ''' to looking for the next header.
    ''' </summary>
    Private Enum MzPemParseState As Int32
        None = 0
        LookingForBlockName = 1
        LookingForPropertiesHeading = 2
        ReadingParameters = 3
        ReadingInputs = 4
    End Enum

    ''' <summary>
    ''' States of the GCM/LCM log parser, in the order they are normally reached: BLOCK DATA
    ''' heading, network device line, TYPE:name block line, then attribute lines until a RESET: line
    ''' starts over.
    ''' </summary>
    Private Enum GcmParseState As Int32
        None = 0
        LookingForBlockDataHeading = 1
        LookingForBlockName = 2
        ReadingAttributes = 3
        LookingForDeviceName = 4
    End Enum

    ''' <summary>
    ''' The path is built from the application folder, so the template must be shipped under
    ''' Resources beside the executable; every parser copies it when the target database does not
    ''' exist yet.
    ''' </summary>
    Public Shared Function GetBlockDatabaseTemplateFileName() As String
        Dim strTemplate As String

        strTemplate = SwFile.ApplicationPathWithTrailingSlash & _
                "Resources\Templates\Databases\ASD Block Database Template.mdb"

        Return strTemplate
    End Function

    ''' <summary>
    ''' Collapses the many file types into the four block formats used by the lookup tables and
    ''' device-type strings; Unknown and any value not listed give None, which later code treats as
    ''' "no format".
    ''' </summary>
    Public Shared Function BlockFileTypeToBlockFormat(ByVal intBlockFileType As VeltaLiaAsdBlockFileType) As VeltaLiaAsdBlockFormat
        Select Case intBlockFileType
            Case VeltaLiaAsdBlockFileType.Unknown : Return VeltaLiaAsdBlockFormat.None
            Case VeltaLiaAsdBlockFileType.GcmText, VeltaLiaAsdBlockFileType.GcmBlk, VeltaLiaAsdBlockFileType.MzBinary, VeltaLiaAsdBlockFileType.PemBinary : Return VeltaLiaAsdBlockFormat.Gcm
            Case VeltaLiaAsdBlockFileType.MzText, VeltaLiaAsdBlockFileType.MzBlk : Return VeltaLiaAsdBlockFormat.Microzone
            Case VeltaLiaAsdBlockFileType.PemBlk, VeltaLiaAsdBlockFileType.PemText : Return VeltaLiaAsdBlockFormat.Pem
            Case VeltaLiaAsdBlockFileType.LcmText, VeltaLiaAsdBlockFileType.LncBlk : Return VeltaLiaAsdBlockFormat.Lcm
            Case Else : Return VeltaLiaAsdBlockFormat.None
        End Select
    End Function

    ''' <summary>
    ''' Carries both the inputs (file names, optional progress bar) and the outputs (contents,
    ''' detected type, block count, error texts) of a parse, so one instance must be passed through
    ''' the whole AnalyzeFile call and read afterwards.
    ''' </summary>
    Public Class BlockParserParameters
        Public SourceFileName As String
        ''' <summary>
        ''' Only this name's extension is used to choose the parser, while the bytes are always read
        ''' from SourceFileName, so the two can differ, for example when a file was copied under a
        ''' temporary name.
        ''' </summary>
        Public OriginalFileName As String
        Public DatabaseFileName As String
        Public PbStatus As System.Windows.Forms.ProgressBar

        ''' <summary>
        ''' Left empty by the caller for a plain text file; the binary converter and the .TXT branch
        ''' of AnalyzeFile fill it beforehand, and ParseMzPemTextFile then parses it instead of
        ''' reading the file again.
        ''' </summary>
        Public FileContents As String
        ''' <summary>
        ''' Starts as Unknown from the full constructor and is set by the parsers; the MZ/PEM text
        ''' parser depends on it staying Unknown until it has counted the USR attributes.
        ''' </summary>
        Public FileType As VeltaLiaAsdBlockFileType

        Public BlockCount As Int32

        ''' <summary>
        ''' FileFormatError describes bad input content, SystemError describes I/O or database
        ''' failures; callers tell success from the Boolean result, and these texts explain a False
        ''' result.
        ''' </summary>
        Public FileFormatError As String
        Public SystemError As String
        Public Warnings As String

        Public Sub New()

        End Sub

        Public Sub New( _
                    ByVal strSourceFileName As String, _
                    ByVal strOriginalFileName As String, _
                    ByVal strDatabaseFileName As String, _
                    ByVal pbStatus As System.Windows.Forms.ProgressBar _
                )

            Me.SourceFileName = strSourceFileName
            Me.OriginalFileName = strOriginalFileName
            Me.DatabaseFileName = strDatabaseFileName
            Me.PbStatus = pbStatus

            ' Unknown here is a precondition of ParseMzPemTextFile, which only detects MZ versus
            ' PEM when the type is still Unknown.
            Me.FileType = VeltaLiaAsdBlockFileType.Unknown

        End Sub
    End Class

    ''' <summary>
    ''' Dispatches on the original file's extension, runs the matching parser, and then runs
    ''' database-wide checks on the result; returns False with FileFormatError or SystemError set on
    ''' any failure.
    ''' </summary>
    Public Shared Function AnalyzeFile(ByVal params As BlockParserParameters) As Boolean
        Dim strErrorMsg As String
        Dim strExt As String
        Dim blnOk As Boolean

        strErrorMsg = String.Empty
        ' The extension is compared without a dot and upper-cased, so "x.txt" and "X.TXT" take the
        ' same branch.
        strExt = SwFile.FileSpecFileExt(params.OriginalFileName).ToUpper

        Select Case strExt
            Case "TXT"
                params.FileContents = SwFile.FileReadAll(params.SourceFileName, strErrorMsg)
                If strErrorMsg <> "" Then
                    params.SystemError = "Unable to read source file: " & strErrorMsg
                    Return False
                End If

                ' A file whose first non-blank text is "-SETUP-" followed by whitespace is taken
                ' as an MZ/PEM export; "BLOCK DATA" anywhere marks a GCM/LCM log. The SETUP test
                ' runs first, so a file matching both patterns goes to the MZ/PEM parser.
                If Regex.IsMatch(params.FileContents, "^\s*\-SETUP\-\s") Then
                    blnOk = ParseMzPemTextFile(params)
                ElseIf Regex.IsMatch(params.FileContents, "BLOCK DATA") Then
                    blnOk = ParseGcmLogTextFile(params)
                Else
                    params.FileFormatError = "Cannot determine file type of .TXT file."
                    Return False
                End If

            ' .LOG files skip content sniffing and always go to the GCM/LCM log parser.
            Case "LOG" : blnOk = ParseGcmLogTextFile(params)
            Case "MZ2"
                ' The binary step only produces text in params.FileContents; the text parser then
                ' builds the database and decides MZ versus PEM from the USR count, not from this
                ' argument.
                blnOk = ParseMzPemBinaryFile(params, VeltaLiaAsdBlockFileType.MzBinary)
                If blnOk Then blnOk = ParseMzPemTextFile(params)

            Case "PEM"
                blnOk = ParseMzPemBinaryFile(params, VeltaLiaAsdBlockFileType.PemBinary)
                If blnOk Then blnOk = ParseMzPemTextFile(params)

            Case "BLK" : blnOk = ParseBlkFile(params)
            Case Else
                params.FileFormatError = "Unrecognized file type (." & strExt & ")"
                Return False
        End Select

        ' Post-checks run against the database the parser just wrote, opened afresh by file name
        ' rather than through the parser's connection.
        If blnOk Then
            Dim dbParam As SwDbConnection
            Dim strSql As String
            Dim strErrorMsg2 As String
            Dim dtDup As DataTable
            Dim rowDup As DataRow
            Dim intBlockIndex As Int32
            Dim strBlockType As String
            Dim strBlockName As String

            dbParam = New SwDbConnection(SwDbNetProvider.AccessOleDb, "")
            dbParam.FileName = params.DatabaseFileName

            strErrorMsg2 = String.Empty
            ' Finds any (BlockType, BlockTypeIndex, BlockName) combination stored more than once;
            ' each such group becomes one entry in the error message.
            strSql = "SELECT BlockType, BlockTypeIndex, BlockName, Count(BlockID) AS BlockCount FROM Blocks GROUP BY BlockType, BlockTypeIndex, BlockName HAVING Count(BlockID) >1;"
            dtDup = dbParam.ExecuteDataTable(strSql, "DupeBlocks", strErrorMsg2)
            If dtDup Is Nothing = False Then
                If dtDup.Rows.Count > 0 Then
                    Dim strDupes As System.Text.StringBuilder

                    strDupes = New System.Text.StringBuilder()

                    For Each rowDup In dtDup.Rows
                        strBlockType = SwDataRow.GetStringValue(rowDup, "BlockType", "", "")
                        strBlockName = SwDataRow.GetStringValue(rowDup, "BlockName", "", "")
                        intBlockIndex = SwDataRow.GetIntegerValue(rowDup, "BlockTypeIndex", 0, 0)

                        If strDupes.Length > 0 Then strDupes.Append(", ")

                        ' An index of 0 means the block type has no index, so it is left out:
                        ' duplicates PID/0/FAN and PID/2/FAN are reported as "PID:FAN, PID:2:FAN".
                        If intBlockIndex = 0 Then
                            strDupes.Append(strBlockType & ":" & strBlockName)
                        Else
                            strDupes.Append(strBlockType & ":" & intBlockIndex.ToString & ":" & strBlockName)

                        End If


                    Next rowDup

                    params.FileFormatError = "There are duplicate blocks in the file: " & strDupes.ToString

                    blnOk = False

                End If
            End If

            ' This check still runs when the duplicate test has just set blnOk to False, so a GCM
            ' file with duplicates can also be reclassified as LCM.
            If params.FileType = VeltaLiaAsdBlockFileType.GcmBlk OrElse params.FileType = VeltaLiaAsdBlockFileType.GcmText Then
                Dim dtBlocks As DataTable
                Dim blnHasDevice As Boolean
                Dim rowBlocks As DataRow

                strSql = "SELECT BlockType, Count(BlockID) AS CountOfBlockID FROM Blocks GROUP BY BlockType"
                dtBlocks = dbParam.ExecuteDataTable(strSql, "BlockCounts", strErrorMsg2)
                If dtBlocks Is Nothing = False Then
                    For Each rowBlocks In dtBlocks.Rows
                        strBlockType = SwDataRow.GetStringValue(rowBlocks, "BlockType", "", "")
                        ' One device block is enough: as soon as any block type passes
                        ' IsDeviceBlock the scan stops and the data stays GCM.
                        If VeltaLiaAsdBlockNode.IsDeviceBlock(strBlockType) Then
                            blnHasDevice = True
                            Exit For
                        End If
                    Next rowBlocks

                    If blnHasDevice = False Then
                        ' This file was incorrectly used to create device of type GCM, when the
                        ' blocks are actually for a device of type LCM.
                        ' Now correct the database file and change the file type to LCM.

                        strSql = "UPDATE [Parameters] SET DeviceType = 'LCM'"
                        dbParam.ExecuteNonQuery(strSql, strErrorMsg2)

                        ' The type becomes LcmBlk whether the source was a GCM text log or a GCM
                        ' .BLK, so callers see a BLK-style LCM type after this correction.
                        params.FileType = VeltaLiaAsdBlockFileType.LcmBlk
                    End If
                End If
            End If

        End If

        Return blnOk

    End Function

    ''' <summary>
    ''' Formats a block for error messages as type:index with ":name" added only when a name exists,
    ''' e.g. "PID:3:Zone A" or "PMSYS:0".
    ''' </summary>
    Private Shared Function MzPemBlockTypeNameToString( _
                ByVal strBlockType As String, _
                ByVal intBlockTypeIndex As Int32, _
                ByVal strBlockName As String) As String

        Return strBlockType & ":" & intBlockTypeIndex & _
                SwString.IIf(strBlockName <> String.Empty, ":" & strBlockName, "")
    End Function

    ''' <summary>
    ''' Decides whether an attribute line marks the current block as NOT USED; the answer depends on
    ''' the block format, so the same attribute can mean different things for MZ and PEM files.
    ''' </summary>
    Private Shared Function MzPemBlockAttributeIndicatesUnusedBlock( _
                        ByVal intFileType As VeltaLiaAsdBlockFileType, _
                        ByVal strBlockType As String, _
                        ByVal strAttributeName As String, _
                        ByVal strAttributeValue As String _
                    ) As Boolean

        ' Typical pattern is to have a PEM or MZ Setup File that looks like this:
        '	MSPR	1
        '	SCALE	PSI
        '	ACTON	NOT USED
        '	BCKGD	NONE
        '		<timestamp>	ACTON	NOT USED
        ' Thus, if an ACTON attribute with attribute value NOT USED is encountered
        ' after the block has been declared to be existing (e.g. not like above) then
        ' it must mean the block itself is a NOT USED Block.

        Select Case BlockFileTypeToBlockFormat(intFileType)
            ' Microzone blocks are dropped on ACTON or CONFG set to NOT USED, and SEQ blocks also
            ' on NSTGS set to NOT USED.
            Case VeltaLiaAsdBlockFormat.Microzone
                If strAttributeName = "ACTON" AndAlso strAttributeValue = "NOT USED" Then
                    Return True
                End If

                If strAttributeName = "CONFG" AndAlso strAttributeValue = "NOT USED" Then
                    Return True
                End If

                If strBlockType = "SEQ" AndAlso strAttributeName = "NSTGS" AndAlso strAttributeValue = "NOT USED" Then
                    Return True
                End If

            ' PEM blocks are dropped only on CONFG set to NOT USED.
            Case VeltaLiaAsdBlockFormat.Pem
                If strAttributeName = "CONFG" AndAlso strAttributeValue = "NOT USED" Then
                    Return True
                End If
        End Select
        ' Any other format, including None while FileType is still Unknown, never reports a block
        ' as unused. That keeps the -SETUP- and -ACCESS- sections, which are read before the type
        ' is known, from being deleted.
        Return False
    End Function

    ''' <summary>
    ''' Parses MZ/PEM text into Blocks and BlockAttributes. It reads FileContents (or the source
    ''' file when that is empty), walks the lines with MzPemParseState, and decides MZ or PEM from
    ''' the USR count in the -ACCESS- section before the first ordinary block. Every exit goes
    ''' through ErrorExit or the success return, and both close the connection.
    ''' </summary>
    Private Shared Function ParseMzPemTextFile(ByVal params As BlockParserParameters) As Boolean
        Dim strErrorMsg As String
        Dim strSql As String
        Dim dbParam As SwDbConnection
        Dim dbCmd As SwDbCommand

        Dim blnExists As Boolean
        Dim strTemplateFileName As String

        strErrorMsg = String.Empty

        dbParam = Nothing

        blnExists = SwFile.FileExists(params.DatabaseFileName)

        If blnExists = False Then
            strTemplateFileName = SwFile.ApplicationPathWithTrailingSlash & _
                        "Resources\PM Drone Block File Template.mdb"

            ' A new database always starts from the shared template; when the file already exists,
            ' only its Blocks and BlockAttributes rows are cleared below, and other tables keep
            ' their contents.
            params.SystemError = SwFile.FileCopy(GetBlockDatabaseTemplateFileName, params.DatabaseFileName, True)
            If params.SystemError <> "" Then GoTo ErrorExit
        End If

        dbParam = New SwDbConnection(params.DatabaseFileName)
        dbCmd = dbParam.Open(params.SystemError)

        If params.SystemError <> "" Then GoTo ErrorExit

        Dim intBlockID As Int32

        If blnExists Then
            ' Failures of these two deletes are not checked, and strErrorMsg may carry their text
            ' into the later checks that test it.
            dbCmd.ExecuteNonQuery("DELETE * FROM Blocks", strErrorMsg)
            dbCmd.ExecuteNonQuery("DELETE * FROM BlockAttributes", strErrorMsg)
        End If

        If params.FileContents = String.Empty Then
            ' Normal case. File is text but has not been previously processed.
            params.FileContents = SwFile.FileReadAll(params.SourceFileName, params.SystemError)
            If params.SystemError <> String.Empty Then GoTo ErrorExit

        Else
            ' Special case where FileContents contains file text read from a binary file
        End If


        Dim astrLine() As String

        ' Lines are trimmed one by one inside the loop, so indentation in the export does not
        ' matter; i is the zero-based line index used in error messages.
        astrLine = SwString.SplitLines(params.FileContents, False)

        Dim strBlockName As String
        Dim strBlockType As String
        Dim strAttributeType As String
        Dim intBlockTypeIndex As Int32
        Dim blnBlockDeterminedUnused As Boolean
        Dim blnAccessFound As Boolean

        strBlockName = String.Empty
        strBlockType = String.Empty
        strAttributeType = String.Empty
        ' BlockCount counts only ordinary blocks; PMSYS pseudo-blocks and blocks later found NOT
        ' USED are not included.
        params.BlockCount = 0
        blnAccessFound = False

        ' Used only to tell PEM from MZ: 3 USR attributes mean PEM and 8 mean MZ (see the
        ' detection step below).
        Dim intUsrCount As Int32    ' Number of USR attributes found in the -ACCESS- section
        intUsrCount = 0

        If params.PbStatus Is Nothing = False Then
            params.PbStatus.Value = 0
            params.PbStatus.Maximum = astrLine.Length
        End If

        Dim iState As MzPemParseState
        ' intBlockID starts at its default of 0 and is incremented before each insert, so stored
        ' BlockIDs run 1, 2, 3 in file order, PMSYS blocks included.
        iState = MzPemParseState.LookingForBlockName

        Dim strLine As String
        Dim i As Int32
        Dim intAt As Int32
        Dim intColon As Int32

        For i = 0 To astrLine.Length - 1
            If params.PbStatus Is Nothing = False Then params.PbStatus.Value = i

            ' Keeps the window painting and the progress bar moving during long files.
            System.Windows.Forms.Application.DoEvents()

            strLine = astrLine(i).Trim

ReprocessLine:
            Select Case iState
                Case MzPemParseState.LookingForBlockName
                    If strLine = String.Empty Then
                        ' Ignore Blank Lines

                    Else
                        ' The three dashed section names become PMSYS pseudo-blocks with index 0,
                        ' stored like real blocks so their attributes have a BlockID to belong to.
                        If strLine = "-SETUP-" Then
                            strBlockType = "PMSYS"
                            intBlockTypeIndex = 0
                            strBlockName = "SETUP"
                            iState = MzPemParseState.LookingForPropertiesHeading

                        ElseIf strLine = "-ACCESS-" Then
                            strBlockType = "PMSYS"
                            intBlockTypeIndex = 0
                            strBlockName = "ACCESS"
                            iState = MzPemParseState.LookingForPropertiesHeading

                        ElseIf strLine = "-ATTRIB-" Then
                            strBlockType = "PMSYS"
                            intBlockTypeIndex = 0
                            strBlockName = "ATTRIB"
                            iState = MzPemParseState.LookingForPropertiesHeading

                        Else
                            ' The file type is settled at the first ordinary block header, which
                            ' must come after the -ACCESS- section. For example, 8 USR lines give
                            ' 8 - 3 = 5, so MzText; 3 USR lines give 0, so PemText; anything else,
                            ' or no USR lines at all, is a format error.
                            If params.FileType = VeltaLiaAsdBlockFileType.Unknown Then
                                If blnAccessFound Then
                                    Dim intUsrExpected As Int32

                                    intUsrExpected = intUsrCount - 3
                                    Select Case intUsrExpected
                                        Case 0 : params.FileType = VeltaLiaAsdBlockFileType.PemText
                                        Case 5 : params.FileType = VeltaLiaAsdBlockFileType.MzText
                                        Case Else : params.FileFormatError = "There were " & intUsrCount.ToString & " USR attributes in the -ACCESS- section.  This is not valid."
                                            GoTo ErrorExit
                                    End Select

                                Else
                                    params.FileFormatError = "The -ACCESS- section was not found."
                                    GoTo ErrorExit
                                End If
                            End If

                            ' A header such as "PID:3 <Zone A>" splits at the first space into
                            ' type text "PID:3" and name "<Zone A>"; a header with no space is a
                            ' type with no name.
                            intAt = InStr(strLine, " ")

                            If intAt <> 0 Then
                                strBlockType = SwString.StrLeft(strLine, intAt).Trim
                                strBlockName = Mid$(strLine, intAt + 1).Trim
                            Else
                                strBlockType = strLine
                                strBlockName = String.Empty
                            End If

                            ' Now extract the block type index if the Block Type Name string includes a Block Type Index

                            intColon = InStr(strBlockType, ":")
                            ' For the same header, the colon at position 4 gives index 3 from the
                            ' text after it, and the type becomes the first three characters of
                            ' the line, "PID"; a header without a colon gets index 0.
                            If intColon > 0 Then
                                intBlockTypeIndex = SwInteger.Parse(Mid$(strBlockType, intColon + 1), 0, "")
                                strBlockType = SwString.StrLeft(strLine, intColon - 1)
                            Else
                                intBlockTypeIndex = 0
                            End If

                            If strBlockName <> String.Empty Then
                                ' Some MicroZones (and perhaps Pem devices) put < > characters around the Block Name

                                If strBlockName.StartsWith("<") Then
                                    ' The first and last characters are removed, so "<Zone A>"
                                    ' becomes "Zone A".
                                    strBlockName = Mid$(strBlockName, 2, strBlockName.Length - 2).Trim
                                End If
                            End If
                        End If

                        ' The block row is written as soon as the header is seen; if an attribute
                        ' later marks it NOT USED, the row is deleted again and its ID reused.
                        intBlockID += 1

                        strSql = _
                            "INSERT INTO Blocks (BlockID, BlockName, BlockTypeIndex, BlockType) VALUES (" & _
                            SwString.StrSqlParam(intBlockID, False) & _
                            SwString.StrSqlParam(strBlockName, False) & _
                            SwString.StrSqlParam(intBlockTypeIndex, False) & _
                            SwString.StrSqlParam(strBlockType, True) & _
                            ")"

                        dbCmd.ExecuteNonQuery(strSql, strErrorMsg)
                        If strErrorMsg <> "" Then
                            params.SystemError = SwString.StrSqlErrorMsg("Unable to INSERT Block", strErrorMsg, strSql)
                            GoTo ErrorExit
                        End If

                        ' Ordinary blocks get the output attributes listed for their type in the
                        ' lookup table, stored with type "O" and an empty value, since the export
                        ' does not list outputs.
                        If strBlockType <> "PMSYS" Then
                            ' Do not count SETUP, ATTRIB or ACCESS special blocks!

                            params.BlockCount += 1

                            ' After adding a new Block, add the block's output attributes!

                            Dim strAttribute As String
                            Dim astrAttribute As ArrayList

                            astrAttribute = Nothing

                            If params.FileType = VeltaLiaAsdBlockFileType.MzText Then
                                astrAttribute = VeltaLiaAsdBlockLookupTables.MzOutputAttributesByBlockType(strBlockType)

                            ElseIf params.FileType = VeltaLiaAsdBlockFileType.PemText Then
                                astrAttribute = VeltaLiaAsdBlockLookupTables.PemOutputAttributesByBlockType(strBlockType)

                            Else
                                ' Reached only if the USR detection above left FileType at
                                ' something other than MzText or PemText, for example a value set
                                ' by the caller before parsing.
                                params.FileFormatError = "Unable to determine file type"
                                GoTo ErrorExit
                            End If

                            For Each strAttribute In astrAttribute
                                strSql = _
                                    "INSERT INTO BlockAttributes (BlockID, AttributeName, AttributeType, AttributeValue) VALUES (" & _
                                    SwString.StrSqlParam(intBlockID, False) & _
                                    SwString.StrSqlParam(strAttribute, False) & _
                                    SwString.StrSqlParam("O", False) & _
                                    SwString.StrSqlParam("", True) & _
                                    ")"

                                dbCmd.ExecuteNonQuery(strSql, strErrorMsg)
                                If strErrorMsg <> "" Then
                                    params.SystemError = SwString.StrSqlErrorMsg("Unable to INSERT Block Output Attribute", strErrorMsg, strSql)
                                    GoTo ErrorExit
                                End If
                            Next strAttribute

                        End If

                        ' Each new block starts as used; the flag is set only by the NOT USED
                        ' handling below.
                        blnBlockDeterminedUnused = False
                        iState = MzPemParseState.LookingForPropertiesHeading
                    End If
                ' Right after a header, only a section heading or a blank line is allowed; a blank
                ' line ends the block, and any other text stops the parse with the line index and
                ' block in the message.
                Case MzPemParseState.LookingForPropertiesHeading
                    If strLine = "-Parameters-" Then
                        iState = MzPemParseState.ReadingParameters
                        strAttributeType = "P"

                    ElseIf strLine = "-Inputs-" Then
                        iState = MzPemParseState.ReadingInputs
                        strAttributeType = "I"

                    ElseIf strLine = String.Empty Then
                        iState = MzPemParseState.LookingForBlockName

                    Else
                        params.FileFormatError = "At line # " & i & ": Unexpected text '" & strLine & "' while looking for Properties Heading in " & MzPemBlockTypeNameToString(strBlockType, intBlockTypeIndex, strBlockName)

                        GoTo ErrorExit
                    End If
                ' Both sections share one reader; only strAttributeType ("P" or "I", set by the
                ' heading) differs in the stored rows.
                Case MzPemParseState.ReadingParameters, MzPemParseState.ReadingInputs

                    If strLine = String.Empty Then
                        iState = MzPemParseState.LookingForBlockName

                    ElseIf strLine.StartsWith("<") = False Then
                        iState = MzPemParseState.LookingForPropertiesHeading
                        GoTo ReprocessLine
                    Else
                        Dim strAttributeName As String
                        Dim intEndBracket As Int32
                        Dim strAttributeValue As String

                        ' Once a block has been deleted as NOT USED, any further attribute line in
                        ' that block is treated as a format error instead of being attached to an
                        ' ID that no longer exists.
                        If blnBlockDeterminedUnused Then
                            params.FileFormatError = "Found Attribute Line '" & strLine & "' after block was determined NOT USED at line " & i
                            GoTo ErrorExit
                        End If


                        ' For "<SCALE> PSI" the closing bracket is at 7, so the name text is
                        ' "<SCALE>" and the value "PSI"; a line with no ">" is all name with an
                        ' empty value.
                        intEndBracket = InStr(strLine, ">")

                        If intEndBracket = 0 Then
                            strAttributeName = strLine.Trim
                            strAttributeValue = String.Empty
                        Else
                            strAttributeName = Left$(strLine, intEndBracket).Trim
                            strAttributeValue = Mid$(strLine, intEndBracket + 1).Trim
                        End If

                        If strAttributeName.StartsWith("<") Then
                            ' The brackets are stripped and the name is cut to 5 characters, so
                            ' "<SETPOINT>" is stored as "SETPO"; the lookup tables and
                            ' unused-block rules compare these short names.
                            strAttributeName = Left$(Mid$(strAttributeName, 2, strAttributeName.Length - 2).Trim, 5)
                        Else
                            params.FileFormatError = "Unexpected Attribute Name (missing <'s) at line " & i
                            GoTo ErrorExit
                        End If

                        ' A matching attribute deletes both the block row and any attributes
                        ' already stored for it, including the output attributes added at the
                        ' header.
                        If MzPemBlockAttributeIndicatesUnusedBlock(params.FileType, strBlockType, strAttributeName, strAttributeValue) Then
                            ' Don't record this attribute. Delete the Block and its attributes.

                            strSql = "DELETE FROM Blocks WHERE BlockID = " & intBlockID.ToString

                            dbCmd.ExecuteNonQuery(strSql, strErrorMsg)
                            If strErrorMsg <> "" Then
                                params.SystemError = SwString.StrSqlErrorMsg("Unable to DELETE Unused Block '" & strBlockName & ":" & intBlockTypeIndex.ToString, strErrorMsg, strSql)
                                GoTo ErrorExit
                            End If

                            strSql = "DELETE FROM BlockAttributes WHERE BlockID = " & intBlockID.ToString

                            dbCmd.ExecuteNonQuery(strSql, strErrorMsg)
                            If strErrorMsg <> "" Then
                                params.SystemError = SwString.StrSqlErrorMsg("Unable to DELETE Unused Block Attributes for '" & strBlockName & ":" & intBlockTypeIndex.ToString, strErrorMsg, strSql)
                                GoTo ErrorExit
                            End If

                            ' Rolling the ID back means the next block header takes the same
                            ' BlockID, so IDs stay contiguous with no gap for the dropped block.
                            intBlockID -= 1
                            If strBlockType <> "PMSYS" Then params.BlockCount -= 1
                            blnBlockDeterminedUnused = True

                        Else
                            strSql = _
                                "INSERT INTO BlockAttributes (BlockID, AttributeName, AttributeType, AttributeValue) VALUES (" & _
                                SwString.StrSqlParam(intBlockID, False) & _
                                SwString.StrSqlParam(strAttributeName, False) & _
                                SwString.StrSqlParam(strAttributeType, False) & _
                                SwString.StrSqlParam(strAttributeValue, True) & _
                                ")"

                            dbCmd.ExecuteNonQuery(strSql, strErrorMsg)
                            If strErrorMsg <> "" Then
                                params.SystemError = SwString.StrSqlErrorMsg("Unable to INSERT BlockAttribute", strErrorMsg, strSql)
                                GoTo ErrorExit
                            End If

                            ' Only USR attributes inside the PMSYS ACCESS block count toward
                            ' MZ/PEM detection; seeing any of them also marks the -ACCESS- section
                            ' as found.
                            If strBlockType = "PMSYS" AndAlso strBlockName = "ACCESS" AndAlso strAttributeName.StartsWith("USR") Then
                                blnAccessFound = True
                                intUsrCount += 1
                            End If
                        End If
                    End If
                Case Else
            End Select
        Next

        ' The device type string comes from the format of the detected file type, and IsComplete
        ' is set only here, after every line has been stored, so a parse that fails part way never
        ' marks the database complete.
        strSql = "UPDATE [Parameters] SET DeviceType = " & _
                SwString.StrSqlParam(VeltaLiaAsdBlockManager.BlockFormatToDeviceTypeString(BlockFileTypeToBlockFormat(params.FileType)), False) & _
                "IsComplete = True, VersionBlockParser = " & _
                SwString.StrSqlParam(VersionBlockParser, True)

        dbCmd.ExecuteNonQuery(strSql, strErrorMsg)
        If strErrorMsg <> "" Then
            params.SystemError = SwString.StrSqlErrorMsg("Unable to UPDATE Parameters", strErrorMsg, strSql)
            GoTo ErrorExit
        End If

        If dbParam Is Nothing = False Then dbParam.Close()
        Return True

ErrorExit:
        ' Errors jump here with SystemError or FileFormatError already set; the rows written so
        ' far stay in the database, but IsComplete is not set.
        If dbParam Is Nothing = False Then dbParam.Close()
        Return False

    End Function

    ''' <summary>
    ''' Prepares the database for a GCM/LCM log and delegates the line parsing to ParseGcmBlockData.
    ''' It then derives FileType and BlockCount from what was stored and records device type and
    ''' version in Parameters. Unlike the MZ/PEM path, it also clears the VeoGroup tables.
    ''' </summary>
    Private Shared Function ParseGcmLogTextFile(ByVal params As BlockParserParameters) As Boolean
        Dim strErrorMsg As String
        Dim blnExists As Boolean

        strErrorMsg = String.Empty

        blnExists = SwFile.FileExists(params.DatabaseFileName)

        If blnExists = False Then
            ' Template copy errors, open errors and parse errors all end up in strErrorMsg, which
            ' becomes SystemError at ErrorExit; this path never sets FileFormatError.
            strErrorMsg = SwFile.FileCopy(GetBlockDatabaseTemplateFileName, params.DatabaseFileName, True)
            If strErrorMsg <> "" Then GoTo ErrorExit
        End If

        Dim dbParam As SwDbConnection = Nothing
        Dim dbCmd As SwDbCommand

        dbParam = New SwDbConnection(params.DatabaseFileName)
        dbCmd = dbParam.Open(strErrorMsg)
        If strErrorMsg <> String.Empty Then GoTo ErrorExit

        Dim strSql As String

        strSql = "DELETE * FROM Blocks"
        dbCmd.ExecuteNonQuery(strSql, strErrorMsg)

        strSql = "DELETE * FROM BlockAttributes"
        dbCmd.ExecuteNonQuery(strSql, strErrorMsg)

        strSql = "DELETE * FROM VeoGroups"
        dbCmd.ExecuteNonQuery(strSql, strErrorMsg)

        strSql = "DELETE * FROM VeoGroupAttributes"
        dbCmd.ExecuteNonQuery(strSql, strErrorMsg)

        Dim intBlockFormat As VeltaLiaAsdBlockFormat

        strErrorMsg = ParseGcmBlockData(dbCmd, params.SourceFileName, params.PbStatus, intBlockFormat)
        If strErrorMsg <> String.Empty Then GoTo ErrorExit

        ' A log whose device line was never found leaves the format None and is still typed
        ' GcmText here, although None is what gets written as DeviceType below.
        If intBlockFormat = VeltaLiaAsdBlockFormat.Lcm Then
            params.FileType = VeltaLiaAsdBlockFileType.LcmText
        Else
            params.FileType = VeltaLiaAsdBlockFileType.GcmText
        End If

        strSql = "SELECT COUNT(*) FROM Blocks"
        ' BlockCount is taken from the table itself rather than from the parser, so it is the
        ' number of rows actually stored.
        params.BlockCount = dbCmd.ExecuteScalarInteger(strSql, strErrorMsg, 0)

        If strErrorMsg = String.Empty Then
            strSql = "UPDATE [Parameters] SET DeviceType = " & _
                    SwString.StrSqlParam(VeltaLiaAsdBlockManager.BlockFormatToDeviceTypeString(intBlockFormat), False) & _
                    "IsComplete = True, VersionBlockParser = " & _
                    SwString.StrSqlParam(VersionBlockParser, True)

            dbCmd.ExecuteNonQuery(strSql, strErrorMsg)
            If strErrorMsg <> "" Then
                strErrorMsg = SwString.StrSqlErrorMsg("Unable to UPDATE Parameters", strErrorMsg, strSql)
                GoTo ErrorExit
            End If
        End If

        ' Clearing dbParam after the normal close lets execution fall through ErrorExit without
        ' closing the connection twice.
        dbParam.Close()
        dbParam = Nothing

ErrorExit:
        If dbParam Is Nothing = False Then dbParam.Close()
        params.SystemError = strErrorMsg
        ' Success is judged only by SystemError being empty.
        Return (params.SystemError = String.Empty)

    End Function

    ''' <summary>
    ''' Reads the log file and fills Blocks and BlockAttributes through the given command; returns
    ''' an empty string on success or the error text. The block format found on the first valid
    ''' device line is returned through intBlockFormat. Because a RESET: line is the only way out of
    ''' attribute reading, each block needs its own BLOCK DATA heading and device line.
    ''' </summary>
    Private Shared Function ParseGcmBlockData(ByVal swCmd As SwDbCommand, ByVal strSourceFile As String, ByVal pbStatus As System.Windows.Forms.ProgressBar, ByRef intBlockFormat As VeltaLiaAsdBlockFormat) As String
        Dim strErrorMsg As String
        Dim strFileContents As String
        Dim intNumBlocks As Int32
        Dim strBlockName As String
        Dim strBlockType As String
        Dim strSql As String
        Dim astrLine() As String

        strErrorMsg = String.Empty
        intBlockFormat = VeltaLiaAsdBlockFormat.None

        strFileContents = SwFile.FileReadAll(strSourceFile, strErrorMsg)

        If strErrorMsg <> "" Then GoTo ErrorExit

        astrLine = SwString.SplitLines(strFileContents, False)

        Dim iState As GcmParseState

        strBlockType = String.Empty

        If pbStatus Is Nothing = False Then
            pbStatus.Value = 0
            pbStatus.Maximum = astrLine.Length
        End If
        
        iState = GcmParseState.LookingForBlockDataHeading

        Dim intLine As Int32
        Dim str As String
        Dim intAt As Int32

        For intLine = 0 To astrLine.Length - 1
            If pbStatus Is Nothing = False Then pbStatus.Value = intLine

            System.Windows.Forms.Application.DoEvents()
            str = astrLine(intLine).Trim

            ' Attribute values can wrap onto the next line, so before an attribute line is parsed
            ' the following line is examined and, when it looks like a continuation, appended to
            ' the current text and consumed.
            If iState = GcmParseState.ReadingAttributes Then
                Dim blnSkip As Boolean

                blnSkip = False

                ' The last line has no successor to inspect and is taken as is.
                If intLine < (astrLine.Length - 1) Then
                    Dim strNext As String

                    strNext = astrLine(intLine + 1).Trim
                    If strNext.Length = 0 Then

                        ' Ignore blank line
                        blnSkip = False

                    ElseIf str.StartsWith("RESET:") OrElse strNext.StartsWith("RESET:") Then
                        ' Ignore RESET: command
                        blnSkip = False

                    ElseIf strNext.Length > 0 AndAlso strNext.Length < 8 Then
                        ' There must be 7 chars for an Attribute name; if not, the next
                        ' line is a short continuation line such as OCJADD
                        blnSkip = True
                    ElseIf Mid$(strNext, 6, 1) <> " " OrElse Mid$(strNext, 7, 1) <> " " Then

                        ' If char 6 and 7 of the next line are not both spaces then it is a
                        ' continuation of the current line.

                        blnSkip = True
                    Else

                        ' Check for special case, where first word on next line is not a known attribute
                        ' Even though it contains <blank><blank>, it is not an attribute name but rather
                        ' the continuation of the value from the previous line!
                        ' Example:
                        ' 		ADFPKH      just below <this> will also give an ADFPKH</this> display

                        Dim strNextAttributeName As String
                        ' When the next line has spaces in both columns 6 and 7, its first five
                        ' characters are looked up as an attribute of the current block type; only
                        ' an unknown name turns it into a continuation.
                        Dim dr As DataRow

                        strNextAttributeName = SwString.StrLeft(strNext, 5).Trim

                        dr = VeltaLiaAsdBlockLookupTables.GcmStandardAttributeTable.FindRow("LookupKey", strBlockType & ":" & strNextAttributeName, strErrorMsg)

                        If dr Is Nothing Then
                            blnSkip = True
                        Else
                            blnSkip = False
                        End If

                    End If

                    ' At most one following line is joined per attribute; the extra increment
                    ' makes the For loop skip the consumed line.
                    If blnSkip Then
                        intLine += 1
                        str = str & astrLine(intLine).Trim
                    End If
                Else
                    blnSkip = False
                End If
            End If

            Select Case iState
                ' Everything before the first BLOCK DATA line, and everything between a RESET: and
                ' the next heading, is ignored.
                Case GcmParseState.LookingForBlockDataHeading
                    If str.StartsWith("BLOCK DATA") Then
                        iState = GcmParseState.LookingForDeviceName
                    End If

                Case GcmParseState.LookingForDeviceName
                    Dim objLogInfo As VeltaLiaAsdBlockLogInfo

                    ' Lines that do not parse as network:device:device text are skipped while
                    ' waiting; the first valid one fixes the format for the whole file, and later
                    ' device lines cannot change it.
                    objLogInfo = ParseNetworkDeviceLine(str)
                    If objLogInfo.IsValid Then

                        If intBlockFormat = VeltaLiaAsdBlockFormat.None Then
                            Select Case objLogInfo.DeviceType
                                Case "GCM" : intBlockFormat = VeltaLiaAsdBlockFormat.Gcm
                                Case "LCM" : intBlockFormat = VeltaLiaAsdBlockFormat.Lcm
                                ' Any device type other than LCM is treated as GCM.
                                Case Else : intBlockFormat = VeltaLiaAsdBlockFormat.Gcm
                            End Select
                        End If

                        iState = GcmParseState.LookingForBlockName
                    End If

                Case GcmParseState.LookingForBlockName
                    ' Lines without a colon are skipped in this state; "PID:block name" splits at
                    ' the first colon into type "PID" and name "block name".
                    intAt = InStr(str, ":")
                    If intAt > 0 Then
                        ' It is a line containing a new BLOCK NAME line
                        ' Format typically looks like: PID:block name

                        strBlockType = SwString.StrLeft(str, intAt - 1)
                        strBlockName = Mid$(str, intAt + 1)


                        ' The block type must exist in the standard GCM block table; an unknown
                        ' type stops the parse with its line index.
                        If VeltaLiaAsdBlockLookupTables.GcmStandardBlockTable.FindRow("BlockType", strBlockType, strErrorMsg) Is Nothing Then
                            strErrorMsg = "Unknown Block Type '" & strBlockType & "' at line " & intLine
                            GoTo ErrorExit
                        End If

                        ' GCM blocks are numbered 1, 2, 3 in file order and always stored with
                        ' BlockTypeIndex 0.
                        intNumBlocks = intNumBlocks + 1

                        strSql = "INSERT INTO Blocks (BlockID, BlockType, BlockTypeIndex, BlockName) VALUES (" & _
                                    SwString.StrSqlParam(intNumBlocks, False) & _
                                    SwString.StrSqlParam(strBlockType, False) & _
                                    SwString.StrSqlParam(0, False) & _
                                    SwString.StrSqlParam(strBlockName, True) & _
                                    ")"
                        swCmd.ExecuteNonQuery(strSql, strErrorMsg)
                        If strErrorMsg <> "" Then
                            strErrorMsg = SwString.StrSqlErrorMsg("Unable to INSERT Block", strErrorMsg, strSql)
                            GoTo ErrorExit
                        End If

                        iState = GcmParseState.ReadingAttributes
                    End If

                Case GcmParseState.ReadingAttributes
                    Dim strAttributeName As String
                    Dim strAttributeType As String
                    Dim strAttributeValue As String
                    Dim drAttribute As DataRow

                    If str = String.Empty Then
                        ' Skip. Ignore blank lines
                    Else
                        ' The name is the first 7 characters trimmed, and the value starts at
                        ' character 30 of the (possibly joined) line, so the log is read as fixed
                        ' columns.
                        strAttributeName = SwString.StrLeft(str, 7).Trim

                        ' A RESET: line ends the current block and the parser goes back to waiting
                        ' for a new BLOCK DATA heading.
                        If strAttributeName = "RESET:" Then
                            ' Log Ended in Search For Data

                            iState = GcmParseState.LookingForBlockDataHeading

                        Else
                            ' Attributes are checked against the standard table by the key
                            ' "type:name", and the attribute type stored comes from that table,
                            ' not from the log.
                            drAttribute = VeltaLiaAsdBlockLookupTables.GcmStandardAttributeTable.FindRow("LookupKey", strBlockType & ":" & strAttributeName, strErrorMsg)
                            If drAttribute Is Nothing Then
                                strErrorMsg = "Invalid attribute '" & strAttributeName & "' for Block Type '" & strBlockType & "' at line " & intLine
                                GoTo ErrorExit
                            End If

                            strAttributeType = SwDataRow.GetStringValue(drAttribute, "AttributeType", "", "")
                            strAttributeValue = Mid$(str, 30)

                            strSql = "INSERT INTO BlockAttributes (BlockID, AttributeName, AttributeType, AttributeValue) VALUES (" & _
                                        SwString.StrSqlParam(intNumBlocks, False) & _
                                        SwString.StrSqlParam(strAttributeName, False) & _
                                        SwString.StrSqlParam(strAttributeType, False) & _
                                        SwString.StrSqlParam(strAttributeValue, True) & _
                                        ")"
                            swCmd.ExecuteNonQuery(strSql, strErrorMsg)
                            If strErrorMsg <> "" Then
                                strErrorMsg = SwString.StrSqlErrorMsg("Unable to INSERT BlockAttribute", strErrorMsg, strSql)
                                GoTo ErrorExit
                            End If
                        End If
                    End If
            End Select
        Next

ErrorExit:
        Return strErrorMsg
    End Function

    ''' <summary>
    ''' Reads the network:device:device prefix of a log line into a VeltaLiaAsdBlockLogInfo. Only
    ''' the text before the first space is used, and it must split on ":" into exactly three parts,
    ''' or the result is marked invalid.
    ''' </summary>
    Public Shared Function ParseNetworkDeviceLine(ByVal strLine As String) As VeltaLiaAsdBlockLogInfo
        Dim strErrorMsg As String
        Dim objInfo As VeltaLiaAsdBlockLogInfo
        Dim strNetwork As String
        Dim strDevice As String

        strErrorMsg = String.Empty

        objInfo = New VeltaLiaAsdBlockLogInfo

        strNetwork = SwString.StrLeftBeforeString(strLine, " ", "")


        Dim astrParts() As String

        astrParts = strNetwork.Split(":"c)

        ' First letter of the device # is L or G
        ' indicating device type LCM or GCM.

        If astrParts.Length <> 3 Then
            ' Lines with more or fewer than three colon-separated parts, such as ordinary text,
            ' come back with IsValid False, which is how the GCM parser skips them.
            objInfo.IsValid = False

        Else
            objInfo.NetworkName = astrParts(0)

            ' When the third part is LOCAL or L00, the device is named by the second part;
            ' otherwise the third part names it.
            If astrParts(2) = "LOCAL" Or astrParts(2) = "L00" Then
                strDevice = astrParts(1)
            Else
                strDevice = astrParts(2)
            End If

            ' The first letter of the chosen part sets the type, L for LCM and anything else GCM,
            ' and the number is parsed from the fourth character on with 0 passed as the fallback,
            ' so "LCM07" gives LCM with the text "07".
            If Left(strDevice, 1) = "L" Then
                objInfo.DeviceType = "LCM"
            Else
                ' Any letter other than "L" is reported as "GCM",
                ' which should always be a valid type.
                objInfo.DeviceType = "GCM"
            End If

            ' Ensure that device number is a valid number!
            objInfo.DeviceNumber = SwInteger.Parse(Mid$(strDevice, 4), 0, "")

            ' The line is marked valid whenever the three-part shape matches, whatever the device
            ' number parse produced.
            objInfo.IsValid = True
        End If

        objInfo.ErrorMessage = strErrorMsg

        Return objInfo

    End Function

    ''' <summary>
    ''' Copies an existing .BLK block database into the target database: Parameters fields, Blocks
    ''' and BlockAttributes with their original IDs, and the VeoGroup tables when the source has
    ''' them. FileType is taken from the stored DeviceType. It returns True only when both error
    ''' strings are empty.
    ''' </summary>
    Private Shared Function ParseBlkFile(ByVal params As BlockParserParameters) As Boolean
        Dim strErrorMsg As String
        Dim blnExists As Boolean

        strErrorMsg = String.Empty

        Dim dbSrc As SwDbConnection
        Dim dbDest As SwDbConnection
        Dim dbSrcCmd As SwDbCommand
        Dim dbDestCmd As SwDbCommand
        Dim strSql As String

        dbSrc = Nothing
        dbDest = Nothing

        strSql = String.Empty

        dbSrc = New SwDbConnection(SwDbNetProvider.AccessOleDb, "")
        dbSrc.FileName = params.SourceFileName

        strSql = "SELECT VersionTemplateMdb FROM [Parameters]"

        Dim intVersionTemplateMdb As Int32

        ' A .BLK is itself an Access database; a zero VersionTemplateMdb, including the 0 fallback
        ' passed in, rejects the file as not produced by the comm utility.
        intVersionTemplateMdb = dbSrc.ExecuteScalarInteger(strSql, String.Empty, 0)

        If intVersionTemplateMdb = 0 Then
            params.FileFormatError = "The .BLK file was not created with the Aldenor NW8000 Comm Utility."
            GoTo ErrorExit
        End If

        blnExists = SwFile.FileExists(params.DatabaseFileName)

        If blnExists = False Then
            params.SystemError = SwFile.FileCopy(GetBlockDatabaseTemplateFileName, params.DatabaseFileName, True)
            If params.SystemError <> "" Then GoTo ErrorExit
        End If

        dbDest = New SwDbConnection(params.DatabaseFileName)
        dbDestCmd = dbDest.Open(strErrorMsg)
        If strErrorMsg <> String.Empty Then GoTo ErrorExit

        ' The target's block and Veo tables are emptied before copying, so a reused database never
        ' mixes old rows with the new file's rows.
        strSql = "DELETE * FROM Blocks"
        dbDestCmd.ExecuteNonQuery(strSql, strErrorMsg)

        strSql = "DELETE * FROM BlockAttributes"
        dbDestCmd.ExecuteNonQuery(strSql, strErrorMsg)

        strSql = "DELETE * FROM VeoGroups"
        dbDestCmd.ExecuteNonQuery(strSql, strErrorMsg)

        strSql = "DELETE * FROM VeoGroupAttributes"
        dbDestCmd.ExecuteNonQuery(strSql, strErrorMsg)

        dbSrcCmd = dbSrc.Open(strErrorMsg)
        If strErrorMsg <> String.Empty Then
            strErrorMsg = SwString.StrSqlErrorMsg("Unable to open BLK File", strErrorMsg, strSql)
            GoTo ErrorExit
        End If

        Dim rowParam As DataRow
        Dim blnIsComplete As Boolean
        Dim blnIsBlocksComplete As Boolean
        Dim blnIsVeoGroupsComplete As Boolean

        strSql = "SELECT * FROM [Parameters]"
        rowParam = dbSrcCmd.ExecuteDataRow(strSql, "Parameters", strErrorMsg)
        If rowParam Is Nothing Then
            strErrorMsg = SwString.StrSqlErrorMsg("Unable to get BLK File Parameters", strErrorMsg, strSql)
            GoTo ErrorExit
        End If

        blnIsComplete = SwDataRow.GetBooleanValue(rowParam, "IsComplete")
        blnIsBlocksComplete = SwDataRow.GetBooleanValue(rowParam, "IsBlocksComplete")
        blnIsVeoGroupsComplete = SwDataRow.GetBooleanValue(rowParam, "IsVeoGroupsComplete")

        ' The source is accepted when either the whole file or at least the block data was marked
        ' complete; the three flags are copied unchanged into the target.
        If blnIsComplete = False AndAlso blnIsBlocksComplete = False Then
            params.FileFormatError = "The Data in the BLK File is not complete"
            GoTo ErrorExit
        End If

        strSql = "UPDATE [Parameters] SET IsComplete = " & _
                    SwString.StrSqlParam(blnIsComplete, False, True) & _
                    "IsBlocksComplete = " & _
                    SwString.StrSqlParam(blnIsBlocksComplete, False, True) & _
                    "IsVeoGroupsComplete = " & _
                    SwString.StrSqlParam(blnIsVeoGroupsComplete, False, True) & _
                    "NetworkName = " & _
                    SwString.StrSqlParam(SwDataRow.GetStringValue(rowParam, "NetworkName", "", ""), False) & _
                    "DeviceType = " & _
                    SwString.StrSqlParam(SwDataRow.GetStringValue(rowParam, "DeviceType", "", ""), False) & _
                    "DeviceNumber = " & _
                    SwString.StrSqlParam(SwDataRow.GetIntegerValue(rowParam, "DeviceNumber", 0, 0), False) & _
                    "VersionCommUtility = " & _
                    SwString.StrSqlParam(SwDataRow.GetIntegerValue(rowParam, "VersionCommUtility", 0, 0), False) & _
                    "VersionBlockParser = " & _
                    SwString.StrSqlParam(VersionBlockParser, True)

        dbDestCmd.ExecuteNonQuery(strSql, strErrorMsg)
        If strErrorMsg <> "" Then
            strErrorMsg = SwString.StrSqlErrorMsg("Unable to UPDATE Parameters", strErrorMsg, strSql)
            GoTo ErrorExit
        End If

        Dim strDeviceType As String

        strDeviceType = SwDataRow.GetStringValue(rowParam, "DeviceType", "", "")

        ' Only the five device types listed are accepted; anything else is reported as an error
        ' after Parameters has already been updated.
        Select Case strDeviceType
            Case "GCM" : params.FileType = VeltaLiaAsdBlockFileType.GcmBlk
            Case "LCM" : params.FileType = VeltaLiaAsdBlockFileType.LcmBlk
            Case "MZ2" : params.FileType = VeltaLiaAsdBlockFileType.MzBinary
            Case "PEM" : params.FileType = VeltaLiaAsdBlockFileType.PemBinary
            Case "LNC" : params.FileType = VeltaLiaAsdBlockFileType.LncBlk
            Case Else
                strErrorMsg = "Unrecognized Device Type '" & strDeviceType & "'"
                GoTo ErrorExit
        End Select

        ' Blocks are copied in BlockID order with their IDs preserved, so attribute rows copied
        ' next still point at the right blocks.
        strSql = "SELECT * FROM Blocks ORDER BY BlockID"
        Dim dtBlocks As DataTable
        Dim rowBlock As DataRow

        dtBlocks = dbSrc.ExecuteDataTable(strSql, "Blocks", strErrorMsg)

        If dtBlocks Is Nothing Then
            strErrorMsg = SwString.StrSqlErrorMsg("Unable to get Blocks from BLK File", strErrorMsg, strSql)
            GoTo ErrorExit
        End If

        ' The progress bar is reset for each table and advanced once per row, with DoEvents only
        ' when a bar was supplied.
        If params.PbStatus Is Nothing = False Then
            params.PbStatus.Value = 0
            params.PbStatus.Maximum = dtBlocks.Rows.Count
        End If

        Dim intBlockID As Int32
        Dim strBlockType As String
        Dim intBlockTypeIndex As Int32
        Dim strBlockName As String

        For Each rowBlock In dtBlocks.Rows
            If params.PbStatus Is Nothing = False Then
                params.PbStatus.Value += 1
                System.Windows.Forms.Application.DoEvents()
            End If
            intBlockID = SwDataRow.GetIntegerValue(rowBlock, "BlockID", 0, 0)
            strBlockName = SwDataRow.GetStringValue(rowBlock, "BlockName", "", "")
            strBlockType = SwDataRow.GetStringValue(rowBlock, "BlockType", "", "")
            intBlockTypeIndex = SwDataRow.GetIntegerValue(rowBlock, "BlockTypeIndex", 0, 0)

            strSql = "INSERT INTO Blocks (BlockID, BlockType, BlockTypeIndex, BlockName) VALUES (" & _
                        SwString.StrSqlParam(intBlockID, False) & _
                        SwString.StrSqlParam(strBlockType, False) & _
                        SwString.StrSqlParam(intBlockTypeIndex, False) & _
                        SwString.StrSqlParam(strBlockName, True) & _
                        ")"
            dbDestCmd.ExecuteNonQuery(strSql, strErrorMsg)
            If strErrorMsg <> "" Then
                strErrorMsg = SwString.StrSqlErrorMsg("Unable to INSERT Block", strErrorMsg, strSql)
                GoTo ErrorExit
            End If
        Next rowBlock

        strSql = "SELECT * FROM BlockAttributes ORDER BY BlockAttributeID"
        Dim dtAttributes As DataTable
        Dim rowAttribute As DataRow
        Dim strAttributeName As String
        Dim strAttributeType As String
        Dim strAttributeValue As String

        dtAttributes = dbSrc.ExecuteDataTable(strSql, "Attributes", strErrorMsg)
        If dtAttributes Is Nothing Then
            strErrorMsg = SwString.StrSqlErrorMsg("Unable to get Block Attributes from BLK File", strErrorMsg, strSql)
            GoTo ErrorExit
        End If

        If params.PbStatus Is Nothing = False Then
            params.PbStatus.Value = 0
            params.PbStatus.Maximum = dtAttributes.Rows.Count
        End If

        For Each rowAttribute In dtAttributes.Rows
            If params.PbStatus Is Nothing = False Then
                params.PbStatus.Value += 1
                System.Windows.Forms.Application.DoEvents()
            End If
            intBlockID = SwDataRow.GetIntegerValue(rowAttribute, "BlockID", 0, 0)
            strAttributeName = SwDataRow.GetStringValue(rowAttribute, "AttributeName", "", "")
            strAttributeType = SwDataRow.GetStringValue(rowAttribute, "AttributeType", "", "")
            strAttributeValue = SwDataRow.GetStringValue(rowAttribute, "AttributeValue", "", "")

            strSql = "INSERT INTO BlockAttributes (BlockID, AttributeName, AttributeType, AttributeValue) VALUES (" & _
                        SwString.StrSqlParam(intBlockID, False) & _
                        SwString.StrSqlParam(strAttributeName, False) & _
                        SwString.StrSqlParam(strAttributeType, False) & _
                        SwString.StrSqlParam(strAttributeValue, True) & _
                        ")"
            dbDestCmd.ExecuteNonQuery(strSql, strErrorMsg)
            If strErrorMsg <> "" Then
                strErrorMsg = SwString.StrSqlErrorMsg("Unable to INSERT BlockAttribute", strErrorMsg, strSql)
                GoTo ErrorExit
            End If
        Next rowAttribute

        ' BlockCount is the number of block rows in the source, PMSYS-style rows included if the
        ' source has any.
        params.BlockCount = dtBlocks.Rows.Count

        strSql = "SELECT * FROM VeoGroups"
        Dim dtVeoGroups As DataTable
        Dim rowVeoGroup As DataRow

        dtVeoGroups = dbSrc.ExecuteDataTable(strSql, "VeoGroups", strErrorMsg)

        ' A source without VeoGroups data returns no table and is not an error; the copy is
        ' skipped.
        If dtVeoGroups Is Nothing = False Then

            For Each rowVeoGroup In dtVeoGroups.Rows
                strSql = _
                    "INSERT INTO VeoGroups (VeoGroupNumber, ViewLevel, ChangeLevel, Title) VALUES (" & _
                        SwString.StrSqlParam(SwDataRow.GetIntegerValue(rowVeoGroup, "VeoGroupNumber", 0, 0), False) & _
                        SwString.StrSqlParam(SwDataRow.GetIntegerValue(rowVeoGroup, "ViewLevel", 0, 0), False) & _
                        SwString.StrSqlParam(SwDataRow.GetIntegerValue(rowVeoGroup, "ChangeLevel", 0, 0), False) & _
                        SwString.StrSqlParam(SwDataRow.GetStringValue(rowVeoGroup, "Title", "", ""), True) & _
                        ")"
                dbDestCmd.ExecuteNonQuery(strSql, strErrorMsg)
                If strErrorMsg <> String.Empty Then
                    params.SystemError = "Unable to copy Veo Group data:" & strErrorMsg
                    GoTo ErrorExit
                End If
            Next rowVeoGroup
        End If

        strSql = "SELECT * FROM VeoGroupAttributes"
        Dim dtVeoGroupAttributes As DataTable
        Dim rowVeoGroupAttributes As DataRow

        dtVeoGroupAttributes = dbSrc.ExecuteDataTable(strSql, "VeoGroupAttributes", strErrorMsg)

        If dtVeoGroupAttributes Is Nothing = False Then

            For Each rowVeoGroupAttributes In dtVeoGroupAttributes.Rows
                strSql = _
                    "INSERT INTO VeoGroupAttributes (VeoGroupNumber, VeoAttributeNumber, Description, AttributeValue) VALUES (" & _
                        SwString.StrSqlParam(SwDataRow.GetIntegerValue(rowVeoGroupAttributes, "VeoGroupNumber", 0, 0), False) & _
                        SwString.StrSqlParam(SwDataRow.GetIntegerValue(rowVeoGroupAttributes, "VeoAttributeNumber", 0, 0), False) & _
                        SwString.StrSqlParam(SwDataRow.GetStringValue(rowVeoGroupAttributes, "Description", "", ""), False) & _
                        SwString.StrSqlParam(SwDataRow.GetStringValue(rowVeoGroupAttributes, "AttributeValue", "", ""), True) & _
                        ")"
                dbDestCmd.ExecuteNonQuery(strSql, strErrorMsg)
                If strErrorMsg <> String.Empty Then
                    params.SystemError = "Unable to copy Veo Group Attribute data:" & strErrorMsg
                    GoTo ErrorExit
                End If
            Next rowVeoGroupAttributes
        Else
            ' Clears any error left by a failed read of VeoGroupAttributes, so a source without
            ' that table still counts as a success.
            strErrorMsg = String.Empty
        End If

ErrorExit:

        ' Both connections are closed on every path, including early exits before either was
        ' opened.
        If dbSrc Is Nothing = False Then dbSrc.Close()
        If dbDest Is Nothing = False Then dbDest.Close()

        ' An earlier SystemError, such as a failed Veo copy or template copy, is kept instead of
        ' being replaced by strErrorMsg.
        If params.SystemError = String.Empty Then params.SystemError = strErrorMsg

        Return (params.SystemError = String.Empty AndAlso params.FileFormatError = String.Empty)

    End Function

    ''' <summary>
    ''' Converts an MZ2 or PEM binary into the text export format by running an external converter
    ''' in a fixed per-device-type folder. It places the result in params.FileContents for
    ''' ParseMzPemTextFile. Returns False with an error set when the size check, the copy, the
    ''' conversion or the result read fails.
    ''' </summary>
    Private Shared Function ParseMzPemBinaryFile(ByVal params As BlockParserParameters, ByVal intFileType As VeltaLiaAsdBlockFileType) As Boolean
        Dim strDeviceType As String
        Dim intExpectedSize As Int32
        Dim lngSize As Long

        If intFileType = VeltaLiaAsdBlockFileType.MzBinary Then
            strDeviceType = "MZ2"
            ' The source must be exactly this many bytes for its device type; any other size is
            ' rejected before anything on disk is touched.
            intExpectedSize = 2072
        ElseIf intFileType = VeltaLiaAsdBlockFileType.PemBinary Then
            strDeviceType = "PEM"
            intExpectedSize = 578
        Else
            params.SystemError = "Unexpected file format in ParseMzBinaryFile"
            Return False
        End If

        lngSize = SwFile.FileSize(params.SourceFileName)
        If lngSize <> intExpectedSize Then
            params.FileFormatError = "The file is the wrong size.  Expected " & intExpectedSize.ToString & " bytes; found " & lngSize.ToString
            Return False
        End If

        ' Delete all TXT and <MzPem> files from directory
        ' This is necessary because a previous converted file with same
        ' name could then be erroneously used!

        Dim astrFiles() As String
        Dim strFile As String

        ' The wait loop below ends as soon as RESULTS.TXT exists, so it depends on these deletions
        ' to avoid reading a result left over from an earlier run.
        astrFiles = SwDirectory.DirectoryGetFiles("C:\PSI\" & strDeviceType, "*." & strDeviceType)
        For Each strFile In astrFiles
            SwFile.FileDelete(strFile, False)
        Next strFile

        astrFiles = SwDirectory.DirectoryGetFiles("C:\PSI\" & strDeviceType, "*.TXT")
        For Each strFile In astrFiles
            SwFile.FileDelete(strFile, False)
        Next strFile

        ' Copy File to C:\PSI\<device type>\Convert.<device type>

        Dim strConvert As String
        Dim strResults As String
        Dim datTimedOut As DateTime

        ' The converter is started with only the device type as argument, so the input must sit at
        ' the fixed name CONVERT.<type> in the folder it works in.
        strConvert = "C:\PSI\" & strDeviceType & "\CONVERT." & strDeviceType
        params.SystemError = SwFile.FileCopy(params.SourceFileName, strConvert, True)
        If params.SystemError <> "" Then Return False
        strResults = "C:\PSI\" & strDeviceType & "\RESULTS.TXT"

        ' Run AutoIt Script to Convert .MZ2, and .PEM Files

        ' Run KillDeadXpsi() to remove "zoombie" processes caused by some
        ' buggy console programs.
        ' Zoombie processes are console emulators that are caused by some
        ' buggy console programs and do not go away on their own.

        Dim intZoombieKill As Int32
        Dim proc As System.Diagnostics.Process

        ' Stale converter console processes are killed before starting, so the timeout below only
        ' waits on this run.
        KillDeadXpsi()

        proc = System.Diagnostics.Process.Start(SwFile.ApplicationPathWithTrailingSlash & _
                    "Resources\ConvertMz2Pem.autoit.exe", strDeviceType)
        ' Up to 60 seconds for RESULTS.TXT to appear, then up to 20 more for the converter to
        ' exit; both loops poll with DoEvents, keeping the UI alive but busy during the wait.
        datTimedOut = DateTime.Now.AddSeconds(60)


        Do While DateTime.Now < datTimedOut AndAlso SwFile.FileExists(strResults) = False
            System.Windows.Forms.Application.DoEvents()
        Loop

        datTimedOut = DateTime.Now.AddSeconds(20)

        Do While DateTime.Now < datTimedOut AndAlso proc.HasExited = False
            System.Windows.Forms.Application.DoEvents()
        Loop

        ' No result file after the waits counts as a timeout; leftover console processes are
        ' killed and their count is put into the error text.
        If SwFile.FileExists(strResults) = False Then
            intZoombieKill = KillDeadXpsi()

            params.SystemError = "Unable to Convert MZ/PEM Binary File. XPSI timed out.  Killed " & intZoombieKill.ToString & " processes"
            Return False
        End If

        ' Kill Zoombie processes here!

        intZoombieKill = KillDeadXpsi()

        ' The copied input is deleted only when a result file exists; on the timeout path above it
        ' stays in the folder until the next run clears it.
        SwFile.FileDelete(strConvert, False)

        If SwFile.FileExists(strResults) = False Then
            params.SystemError = "Unable to Convert MZ/PEM Binary File"
            Return False
        End If

        ' If convert is successful, RESULTS.TXT will exist containing the
        ' "text equivalent" of the MZ/PEM binary file.

        params.FileContents = SwFile.FileReadAll(strResults, params.SystemError)
        ' The result file is deleted right after reading, even when the read failed, so the next
        ' conversion starts with an empty folder.
        SwFile.FileDelete(strResults, False)
        If params.SystemError <> "" Then Return False
        ' An empty result means the conversion produced nothing usable and is reported as a
        ' failure rather than parsed as an empty file.
        If params.FileContents = String.Empty Then
            params.SystemError = "Unable to Convert MZ/PEM Binary File"
            Return False
        End If

        ' Data in params.FileContents can now be parsed as if it were a .TXT file!

        Return True

    End Function

    ''' <summary>
    ''' Kills every process named ntvdm whose main window title, upper-cased, is XPSI.EXE, and
    ''' returns how many were killed. Failure to list processes returns 0, and a failure on one
    ''' process is skipped without stopping the loop.
    ''' </summary>
    Private Shared Function KillDeadXpsi() As Int32
        Dim aProcesses As System.Diagnostics.Process()
        Dim lngCounter As Int32


        Try
            aProcesses = System.Diagnostics.Process.GetProcessesByName("ntvdm")

        Catch ex As Exception
            Return 0
        End Try
        If aProcesses Is Nothing = False Then

            For Each p As System.Diagnostics.Process In aProcesses

                Try
                    ' Matching on the window title limits the kill to console hosts running XPSI,
                    ' leaving other ntvdm processes alone.
                    If p.MainWindowTitle.ToUpper() = "XPSI.EXE" Then
                        p.Kill()
                        lngCounter += 1
                    End If

                Catch ex As Exception
                    ' An exception could be thrown here at random; it is ignored.

                End Try

            Next p
        End If
        Return lngCounter

    End Function

End Class
End Namespace
