Option Explicit On 

Imports System.Diagnostics
Imports System.Text.RegularExpressions
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Knowledge
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Types

Public Class PmAsdBlockParser

    Private Const VersionBlockParser As Integer = 102

    Public Shared mvarGcmStandardAttributeTable As SwLookupTable
    Public Shared mvarGcmStandardBlockTable As SwLookupTable

    Public Shared Property GcmStandardBlockTable() As SwLookupTable
        Get
            If mvarGcmStandardBlockTable Is Nothing Then
                Dim strError As String = String.Empty
                Dim dbConnection As New SwDbConnection(SwFile.ApplicationPathWithTrailingSlash & "Resources\GCM Standard Blocks.mdb")
                Dim strSql = "SELECT * FROM qryGCM_StandardBlocks"
                Dim dt As DataTable = dbConnection.GetDataTable("StandardBlocks", strSql, strError)
                If dt Is Nothing Then
                    MessageBox.Show("Unable to load Standard Block Table: " & strError)
                Else
                    mvarGcmStandardBlockTable = New SwLookupTable(dt)
                End If
            End If
            Return mvarGcmStandardBlockTable
        End Get
        Set(ByVal Value As SwLookupTable)
            mvarGcmStandardBlockTable = Value
        End Set
    End Property

    Public Shared Property GcmStandardAttributeTable() As SwLookupTable
        Get
            If mvarGcmStandardAttributeTable Is Nothing Then
                Dim strError As String = String.Empty
                Dim dbConnection As New SwDbConnection(SwFile.ApplicationPathWithTrailingSlash & "Resources\GCM Standard Blocks.mdb")
                Dim strSql = "SELECT * FROM qryGCM_StandardAttributes"
                Dim dt As DataTable = dbConnection.GetDataTable("StandardAttributes", strSql, strError)
                If dt Is Nothing Then
                    MessageBox.Show("Unable to load Standard Attribute Table: " & strError)
                Else
                    mvarGcmStandardAttributeTable = New SwLookupTable(dt)
                End If
            End If
            Return mvarGcmStandardAttributeTable
        End Get
        Set(ByVal Value As SwLookupTable)
            mvarGcmStandardAttributeTable = Value
        End Set
    End Property

    Public Shared Function GetStandardGcmAttribute(ByVal strBlockType As String, ByVal strAttributeName As String, Optional ByRef strError As String = "") As DataRow
        strError = String.Empty
        If GcmStandardAttributeTable Is Nothing Then
            Return Nothing
        Else
            Return GcmStandardAttributeTable.FindRow("LookupKey", strBlockType & ":" & strAttributeName, strError)
        End If
    End Function

    Public Shared Function GetStandardGcmAttribute(ByVal strPointerValue As String) As DataRow
        Dim strError As String = String.Empty
        Dim intFileFormat As VeltaLiaAsdBlockFormat = VeltaLiaAsdBlockFormat.GcmLogFile
        Dim strBlockType As String = String.Empty
        Dim intBlockIndex As Integer = 0
        Dim strParamString As String = String.Empty
        Dim strAttributeName As String = String.Empty
        Dim blnJustTargetBlock As Boolean = False
        If VeltaLiaAsdBlockAttributeNode.ValueIsPointer(strPointerValue, intFileFormat, strBlockType, intBlockIndex, strParamString, strAttributeName, blnJustTargetBlock) = False Then
            Return Nothing
        Else
            Dim table As SwLookupTable = GcmStandardAttributeTable()
            If Not table Is Nothing Then
                Return table.FindRow("LookupKey", strBlockType & ":" & strAttributeName, strError)
            End If
        End If
    End Function

#Region "Standard Output Attributes"

    Public Shared mvarMzOutputAttributeDataView As DataView
    Public Shared Property MzOutputAttributeDataView() As DataView
        Get
            If mvarMzOutputAttributeDataView Is Nothing Then
                Dim strError As String = String.Empty
                Dim dbConnection As New SwDbConnection(SwFile.ApplicationPathWithTrailingSlash & "Resources\GCM Standard Blocks.mdb")
                Dim strSql = "SELECT * FROM MZ_OutputAttributes"
                Dim dt As DataTable = dbConnection.GetDataTable("MzOutputAttributes", strSql, strError)
                If dt Is Nothing Then
                    MessageBox.Show("Unable to load Standard Microzone Output Attribute Table: " & strError)
                Else
                    mvarMzOutputAttributeDataView = New DataView(dt, "", "BlockType, AttributeName", DataViewRowState.CurrentRows)
                End If
            End If
            Return mvarMzOutputAttributeDataView
        End Get
        Set(ByVal Value As DataView)
            mvarMzOutputAttributeDataView = Value
        End Set
    End Property

    Public Shared Function MzOutputAttributesByBlockType(ByVal strBlockType As String) As ArrayList
        Dim arlFound As New ArrayList
        Dim dv As DataView = MzOutputAttributeDataView
        dv.RowFilter = "BlockType = '" & strBlockType & "'"
        For Each drv As DataRowView In dv
            arlFound.Add(SwDataRow.GetStringValue(drv.Row, "AttributeName"))
        Next
        Return arlFound
    End Function

    Public Shared mvarPemOutputAttributeDataView As DataView
    Public Shared Property PemOutputAttributeDataView() As DataView
        Get
            If mvarPemOutputAttributeDataView Is Nothing Then
                Dim strError As String = String.Empty
                Dim dbConnection As New SwDbConnection(SwFile.ApplicationPathWithTrailingSlash & "Resources\GCM Standard Blocks.mdb")
                Dim strSql = "SELECT * FROM Pem_OutputAttributes"
                Dim dt As DataTable = dbConnection.GetDataTable("PemOutputAttributes", strSql, strError)
                If dt Is Nothing Then
                    MessageBox.Show("Unable to load Standard Microzone Output Attribute Table: " & strError)
                Else
                    mvarPemOutputAttributeDataView = New DataView(dt, "", "BlockType, AttributeName", DataViewRowState.CurrentRows)
                End If
            End If
            Return mvarPemOutputAttributeDataView
        End Get
        Set(ByVal Value As DataView)
            mvarPemOutputAttributeDataView = Value
        End Set
    End Property

    Public Shared Function PemOutputAttributesByBlockType(ByVal strBlockType As String) As ArrayList
        Dim arlFound As New ArrayList
        Dim dv As DataView = PemOutputAttributeDataView()
        dv.RowFilter = "BlockType = '" & strBlockType & "'"
        For Each drv As DataRowView In dv
            arlFound.Add(SwDataRow.GetStringValue(drv.Row, "AttributeName"))
        Next
        Return arlFound
    End Function

#End Region

#Region "Parser"

    Public Class BlockParserParameters
        Public SourceFileName As String
        Public OriginalFileName As String
        Public DatabaseFileName As String
        Public PbStatus As ProgressBar
        Public FileContents As String
        Public FileType As PmConstants.CustomerOrderFileType
        Public BlockCount As Integer
        Public FileFormatError As String
        Public SystemError As String
        Public Warnings As String
        Public Sub New()
        End Sub
        Public Sub New(ByVal strSourceFileName As String, ByVal strOriginalFileName As String, ByVal strDatabaseFileName As String, ByVal pbStatusBar As ProgressBar)
            SourceFileName = strSourceFileName
            OriginalFileName = strOriginalFileName
            DatabaseFileName = strDatabaseFileName
            PbStatus = pbStatusBar
            FileType = PmConstants.CustomerOrderFileType.Unknown
        End Sub
    End Class

    Public Shared Function AnalyzeFile(ByVal params As BlockParserParameters) As Boolean
        Dim blnReturn As Boolean
        Dim strError As String = String.Empty

        Select Case SwFile.FileSpecFileExt(params.OriginalFileName).ToUpper
            Case "TXT"
                params.FileContents = SwFile.FileReadAll(params.SourceFileName, strError)
                If strError <> "" Then
                    params.SystemError = "Unable to read source file: " & strError
                    Return False
                ElseIf Regex.IsMatch(params.FileContents, "^\s*\-SETUP\-\s") Then
                    blnReturn = ParseMzPemTextFile(params)
                ElseIf Regex.IsMatch(params.FileContents, "BLOCK DATA") Then
                    blnReturn = ParseGcmLogTextFile(params)
                Else
                    params.FileFormatError = "Cannot determine file type of .TXT file."
                    Return False
                End If
            Case "LOG"
                blnReturn = ParseGcmLogTextFile(params)
            Case "MZ2"
                blnReturn = ParseMzPemBinaryFile(params, PmConstants.CustomerOrderFileType.MzBinary)
                If blnReturn Then
                    blnReturn = ParseMzPemTextFile(params)
                End If
            Case "PEM"
                blnReturn = ParseMzPemBinaryFile(params, PmConstants.CustomerOrderFileType.PemBinary)
                If blnReturn Then
                    blnReturn = ParseMzPemTextFile(params)
                End If
            Case "BLK"
                blnReturn = ParseBlkFile(params)
            Case Else
                params.FileFormatError = "Unrecognized file type (." & SwFile.FileSpecFileExt(params.OriginalFileName).ToUpper & ")"
                Return False
        End Select

        '---------------------------------
        ' At this point, either all data has been written to the database with no errors,
        ' or we found a problem.  If we found a problem, we're done.
        '---------------------------------

        If blnReturn Then
            Dim db As New SwDbConnection(SwDbNetProvider.OleDb)
            db.FileName = params.DatabaseFileName
            Dim strSql As String
            Dim strError2 As String = String.Empty

            '---------------------------------
            ' Look for Dupe Blocks
            '---------------------------------

            strSql = "SELECT BlockType, BlockTypeIndex, BlockName, Count(BlockID) AS BlockCount FROM Blocks GROUP BY BlockType, BlockTypeIndex, BlockName HAVING Count(BlockID) >1;"
            Dim dtDupes As DataTable = db.ExecuteDataTable(strSql, "DupeBlocks", strError2)
            If Not dtDupes Is Nothing Then
                If dtDupes.Rows.Count > 0 Then
                    Dim sbDupes As New Text.StringBuilder
                    For Each drDupe As DataRow In dtDupes.Rows
                        Dim strBlockType As String = SwDataRow.GetStringValue(drDupe, "BlockType")
                        Dim strBlockName As String = SwDataRow.GetStringValue(drDupe, "BlockName")
                        Dim intBlockIndex As Integer = SwDataRow.GetIntegerValue(drDupe, "BlockTypeIndex")

                        If sbDupes.Length > 0 Then sbDupes.Append(", ")
                        If intBlockIndex = 0 Then
                            sbDupes.Append(strBlockType & ":" & strBlockName)
                        Else
                            sbDupes.Append(strBlockType & ":" & intBlockIndex.ToString & ":" & strBlockName)
                        End If
                    Next
                    params.FileFormatError = "There are duplicate blocks in the file: " & sbDupes.ToString
                    blnReturn = False
                End If
            End If

            '---------------------------------
            ' Set Controller Flag
            '---------------------------------

            If params.FileType = PmConstants.CustomerOrderFileType.GcmBlk _
                    OrElse params.FileType = PmConstants.CustomerOrderFileType.GcmText Then
                strSql = "SELECT BlockType, Count(BlockID) AS CountOfBlockID FROM Blocks GROUP BY BlockType"
                Dim dtBt As DataTable = db.ExecuteDataTable(strSql, "BlockCounts", strError2)
                If Not dtBt Is Nothing Then
                    Dim blnGcmFound As Boolean
                    For Each drBt As DataRow In dtBt.Rows
                        Dim strBlockType As String = SwDataRow.GetStringValue(drBt, "BlockType")
                        If VeltaLiaAsdBlockNode.IsAsdController(strBlockType) Then
                            blnGcmFound = True
                            Exit For
                        End If
                    Next
                    If blnGcmFound = False Then
                        strSql = "UPDATE [Parameters] SET DeviceType = 'LCM'"
                        db.ExecuteNonQuery(strSql, strError2)
                        params.FileType = PmConstants.CustomerOrderFileType.LcmBlk
                    End If
                End If
            End If
        End If

        Return blnReturn
    End Function

    ' ---------------------------------------------------------------------------------------
    ' MZ/PEM Parser Routines 
    ' ---------------------------------------------------------------------------------------

    Private Enum MzPemParseState
        None
        LookingForBlockName
        LookingForPropertiesHeading
        ReadingParameters
        ReadingInputs
    End Enum

    Private Shared Function MzPemBlockTypeNameToString(ByVal strBlockType As String, ByVal intBlockTypeIndex As Integer, ByVal strBlockName As String) As String
        Return strBlockType & ":" & intBlockTypeIndex & SwString.IIf(strBlockName <> String.Empty, ":" & strBlockName, "")
    End Function

    Private Shared Function MzPemBlockAttributeIndicatesUnusedBlock(ByVal intFileType As PmConstants.CustomerOrderFileType, ByVal strBlockType As String, ByVal strAttributeName As String, ByVal strAttributeValue As String) As Boolean
        Select Case PmConstants.CustomerOrderFileTypeToPmBlockFormat(intFileType)
            Case VeltaLiaAsdBlockFormat.Mz2ConfigFile
                If strAttributeName = "ACTON" AndAlso strAttributeValue = "NOT USED" Then
                    Return True
                ElseIf strAttributeName = "CONFG" AndAlso strAttributeValue = "NOT USED" Then
                    Return True
                ElseIf strBlockType = "SEQ" AndAlso strAttributeName = "NSTGS" AndAlso strAttributeValue = "NOT USED" Then
                    Return True
                Else
                    Return False
                End If
            Case VeltaLiaAsdBlockFormat.PemConfigFile
                If strAttributeName = "CONFG" AndAlso strAttributeValue = "NOT USED" Then
                    Return True
                Else
                    Return False
                End If
            Case Else
                Return False
        End Select
    End Function

    Private Shared Function ParseMzPemTextFile(ByVal params As BlockParserParameters) As Boolean
        Dim strError As String = String.Empty

        '---------------------------------
        ' Does the Database File Exist?  If not, create it.  It not, copy from the template.
        '---------------------------------

        Dim blnDatabaseExists As Boolean = SwFile.FileExists(params.DatabaseFileName)
        If Not blnDatabaseExists Then
            Dim strTemplate As String = SwFile.ApplicationPathWithTrailingSlash & "Resources\PM Drone Block File Template.mdb"
            params.SystemError = SwFile.FileCopy(strTemplate, params.DatabaseFileName, True)
            If params.SystemError <> "" Then
                Return False
            End If
        End If

        '---------------------------------
        ' Parse the MZ/PEM File
        '---------------------------------

        Dim dbConnection As SwDbConnection = Nothing
        Dim dbCommand As SwDbCommand

        Dim strLines() As String
        Dim strLine As String

        Dim strSql As String
        Dim intBlockCount As Integer
        Dim blnInsideUsrAccessBlock As Boolean
        Dim intCountOfAttributesWithInvalidNamesAtBeginningOfUsrAccessBlock As Integer
        Dim intReadState As MzPemParseState

        Dim blnBlockIsNotUsed As Boolean
        Dim strBlockType As String
        Dim strBlockName As String
        Dim strAttType As String
        Dim strAttName As String
        Dim strAttValue As String
        Dim intBlockIndex As Integer

        Dim intColonPos As Integer
        Dim intSpacePos As Integer
        Dim intClosingArrowPos As Integer
        Dim arlBlockOutputAttributes As ArrayList

        dbConnection = New SwDbConnection(params.DatabaseFileName)
        dbCommand = dbConnection.Open(params.SystemError)
        If params.SystemError <> "" Then
            GoTo EndParse
        End If

        If blnDatabaseExists Then
            dbCommand.ExecuteNonQuery("DELETE * FROM Blocks", strError)
            dbCommand.ExecuteNonQuery("DELETE * FROM BlockAttributes", strError)
        End If

        If params.FileContents = String.Empty Then
            params.FileContents = SwFile.FileReadAll(params.SourceFileName, params.SystemError)
            If params.SystemError <> String.Empty Then
                GoTo EndParse
            End If
        End If
        strLines = SwString.SplitLines(params.FileContents, False)

        strBlockType = String.Empty
        strBlockName = String.Empty
        strAttType = String.Empty
        params.BlockCount = 0
        blnInsideUsrAccessBlock = False
        intCountOfAttributesWithInvalidNamesAtBeginningOfUsrAccessBlock = 0
        If Not params.PbStatus Is Nothing Then
            params.PbStatus.Value = 0
            params.PbStatus.Maximum = strLines.Length
        End If
        intReadState = MzPemParseState.LookingForBlockName

        For intLineNbr As Integer = 0 To strLines.Length - 1
            If Not params.PbStatus Is Nothing Then params.PbStatus.Value = intLineNbr
            System.Windows.Forms.Application.DoEvents()

            strLine = strLines(intLineNbr).Trim
StartOfParserLoop:
            Select Case intReadState
                Case MzPemParseState.LookingForBlockName
                    If strLine = String.Empty Then
                        Continue For
                    ElseIf strLine = "-SETUP-" Then
                        strBlockType = "PMSYS"
                        intBlockIndex = 0
                        strBlockName = "SETUP"
                        intReadState = MzPemParseState.LookingForPropertiesHeading
                    ElseIf strLine = "-ACCESS-" Then
                        strBlockType = "PMSYS"
                        intBlockIndex = 0
                        strBlockName = "ACCESS"
                        intReadState = MzPemParseState.LookingForPropertiesHeading
                    ElseIf strLine = "-ATTRIB-" Then
                        strBlockType = "PMSYS"
                        intBlockIndex = 0
                        strBlockName = "ATTRIB"
                        intReadState = MzPemParseState.LookingForPropertiesHeading
                    Else
                        If params.FileType = PmConstants.CustomerOrderFileType.Unknown Then
                            If blnInsideUsrAccessBlock Then
                                Select Case intCountOfAttributesWithInvalidNamesAtBeginningOfUsrAccessBlock
                                    Case 3
                                        params.FileType = PmConstants.CustomerOrderFileType.PemText
                                    Case 8
                                        params.FileType = PmConstants.CustomerOrderFileType.MzText
                                    Case Else
                                        params.FileFormatError = "There were " & intCountOfAttributesWithInvalidNamesAtBeginningOfUsrAccessBlock.ToString & " USR attributes in the -ACCESS- section.  This is not valid."
                                        GoTo EndParse
                                End Select
                            Else
                                params.FileFormatError = "The -ACCESS- section was not found."
                                GoTo EndParse
                            End If
                        End If

                        intSpacePos = InStr(strLine, " ")
                        If intSpacePos Then
                            strBlockType = SwString.StrLeft(strLine, intSpacePos).Trim
                            strBlockName = Mid(strLine, intSpacePos + 1).Trim
                        Else
                            strBlockType = strLine
                            strBlockName = String.Empty
                        End If
                        intColonPos = InStr(strBlockType, ":")
                        If intColonPos > 0 Then
                            intBlockIndex = SwInteger.Parse(Mid(strBlockType, intColonPos + 1), 0)
                            strBlockType = SwString.StrLeft(strLine, intColonPos - 1)
                        Else
                            intBlockIndex = 0
                        End If

                        If strBlockName <> String.Empty Then
                            If strBlockName.StartsWith("<") Then
                                strBlockName = Mid(strBlockName, 2, strBlockName.Length - 2).Trim
                            End If
                        End If
                    End If

                    intBlockCount += 1
                    strSql = "INSERT INTO Blocks (BlockID, BlockName, BlockTypeIndex, BlockType) VALUES (" & SwString.StrSqlParam(intBlockCount) & SwString.StrSqlParam(strBlockName) & SwString.StrSqlParam(intBlockIndex) & SwString.StrSqlParam(strBlockType, True) & ")"
                    dbCommand.ExecuteNonQuery(strSql, strError)
                    If strError <> "" Then
                        params.SystemError = SwString.StrSqlErrorMsg("Unable to INSERT Block", strError, strSql)
                        GoTo EndParse
                    End If

                    If strBlockType <> "PMSYS" Then
                        params.BlockCount += 1

                        ' For each output attribute, insert a row in the Block Attributes table
                        arlBlockOutputAttributes = Nothing
                        If params.FileType = PmConstants.CustomerOrderFileType.MzText Then
                            arlBlockOutputAttributes = MzOutputAttributesByBlockType(strBlockType)
                        ElseIf params.FileType = PmConstants.CustomerOrderFileType.PemText Then
                            arlBlockOutputAttributes = PemOutputAttributesByBlockType(strBlockType)
                        Else
                            params.FileFormatError = "Unable to determine file type"
                            GoTo EndParse
                        End If

                        For Each strOutputAttribute As String In arlBlockOutputAttributes
                            strSql = "INSERT INTO BlockAttributes (BlockID, AttributeName, AttributeType, AttributeValue) VALUES (" & SwString.StrSqlParam(intBlockCount) & SwString.StrSqlParam(strOutputAttribute) & SwString.StrSqlParam("O") & SwString.StrSqlParam("", True) & ")"
                            dbCommand.ExecuteNonQuery(strSql, strError)
                            If strError <> "" Then
                                params.SystemError = SwString.StrSqlErrorMsg("Unable to INSERT Block Output Attribute", strError, strSql)
                                GoTo EndParse
                            End If
                        Next
                    End If
                    blnBlockIsNotUsed = False
                    intReadState = MzPemParseState.LookingForPropertiesHeading

                Case MzPemParseState.LookingForPropertiesHeading
                    If strLine = "-Parameters-" Then
                        intReadState = MzPemParseState.ReadingParameters
                        strAttType = "P"
                    ElseIf strLine = "-Inputs-" Then
                        intReadState = MzPemParseState.ReadingInputs
                        strAttType = "I"
                    ElseIf strLine = String.Empty Then
                        intReadState = MzPemParseState.LookingForBlockName
                    Else
                        params.FileFormatError = "At line # " & CStr(intLineNbr) & ": Unexpected text '" & strLine & "' while looking for Properties Heading in " & MzPemBlockTypeNameToString(strBlockType, intBlockIndex, strBlockName)
                        GoTo EndParse
                    End If

                Case MzPemParseState.ReadingParameters, MzPemParseState.ReadingInputs
                    If strLine = String.Empty Then
                        intReadState = MzPemParseState.LookingForBlockName
                    ElseIf Not strLine.StartsWith("<") Then
                        intReadState = MzPemParseState.LookingForPropertiesHeading
                        GoTo StartOfParserLoop
                    Else
                        If blnBlockIsNotUsed = True Then
                            params.FileFormatError = "Found Attribute Line '" & strLine & "' after block was determined NOT USED at line " & CStr(intLineNbr)
                            GoTo EndParse
                        End If

                        intClosingArrowPos = InStr(strLine, ">")
                        If intClosingArrowPos = 0 Then
                            strAttName = strLine.Trim
                            strAttValue = String.Empty
                        Else
                            strAttName = Left(strLine, intClosingArrowPos).Trim
                            strAttValue = Mid(strLine, intClosingArrowPos + 1).Trim
                        End If

                        If strAttName.StartsWith("<") Then
                            strAttName = Left(Mid(strAttName, 2, strAttName.Length - 2).Trim, 5)
                        Else
                            params.FileFormatError = "Unexpected Attribute Name (missing <'s) at line " & CStr(intLineNbr)
                            GoTo EndParse
                        End If

                        If MzPemBlockAttributeIndicatesUnusedBlock(params.FileType, strBlockType, strAttName, strAttValue) Then
                            strSql = "DELETE FROM Blocks WHERE BlockID = " & intBlockCount.ToString
                            dbCommand.ExecuteNonQuery(strSql, strError)
                            If strError <> "" Then
                                params.SystemError = SwString.StrSqlErrorMsg("Unable to DELETE Unused Block '" & strBlockName & ":" & intBlockIndex.ToString, strError, strSql)
                                GoTo EndParse
                            End If
                            strSql = "DELETE FROM BlockAttributes WHERE BlockID = " & intBlockCount.ToString
                            dbCommand.ExecuteNonQuery(strSql, strError)
                            If strError <> "" Then
                                params.SystemError = SwString.StrSqlErrorMsg("Unable to DELETE Unused Block Attributes for '" & strBlockName & ":" & intBlockIndex.ToString, strError, strSql)
                                GoTo EndParse
                            End If
                            intBlockCount -= 1
                            blnBlockIsNotUsed = True
                        Else
                            strSql = "INSERT INTO BlockAttributes (BlockID, AttributeName, AttributeType, AttributeValue) VALUES (" & SwString.StrSqlParam(intBlockCount) & SwString.StrSqlParam(strAttName) & SwString.StrSqlParam(strAttType) & SwString.StrSqlParam(strAttValue, True) & ")"
                            dbCommand.ExecuteNonQuery(strSql, strError)
                            If strError <> "" Then
                                params.SystemError = SwString.StrSqlErrorMsg("Unable to INSERT BlockAttribute", strError, strSql)
                                GoTo EndParse
                            End If

                            ' NOTE: This keeps track of the USR- block names, to differentiate between Mz and Pem files
                            If strBlockType = "PMSYS" AndAlso strBlockName = "ACCESS" AndAlso strAttName.StartsWith("USR") Then
                                blnInsideUsrAccessBlock = True
                                intCountOfAttributesWithInvalidNamesAtBeginningOfUsrAccessBlock += 1
                            End If
                        End If
                    End If
            End Select
        Next

        strSql = "UPDATE [Parameters] SET DeviceType = " & SwString.StrSqlParam(PmConstants.CustomerOrderFileTypeToDeviceTypeString(params.FileType)) & "IsComplete = True, VersionBlockParser = " & SwString.StrSqlParam(VersionBlockParser, True)
        dbCommand.ExecuteNonQuery(strSql, strError)
        If strError <> "" Then
            strError = SwString.StrSqlErrorMsg("Unable to UPDATE Parameters", strError, strSql)
        Else
            If Not dbConnection Is Nothing Then
                dbConnection.Close()
            End If
            Return True
        End If

EndParse:
        If Not dbConnection Is Nothing Then
            dbConnection.Close()
        End If
        Return False
    End Function

    ' ---------------------------------------------------------------------------------------
    ' GCM / LCM Parser Routines 
    ' ---------------------------------------------------------------------------------------

    Private Enum GcmParseState
        None
        LookingForBlockDataHeading
        LookingForBlockName
        ReadingAttributes
        LookingForDeviceName
    End Enum

    ' -----------------------------------------
    ' Parse a GCM/LCM File
    ' -----------------------------------------

    Private Shared Function ParseGcmLogTextFile(ByVal params As BlockParserParameters) As Boolean
        Dim strError As String = String.Empty
        Dim strSql As String
        Dim intBlockFormat As VeltaLiaAsdBlockFormat

        '---------------------------------
        ' Does the Database File Exist?  If not, create it.  It not, copy from the template.
        '---------------------------------

        If Not SwFile.FileExists(params.DatabaseFileName) Then
            Dim strTemplate As String = SwFile.ApplicationPathWithTrailingSlash & "Resources\PM Drone Block File Template.mdb"
            params.SystemError = SwFile.FileCopy(strTemplate, params.DatabaseFileName, True)
            If params.SystemError <> "" Then
                GoTo EndTry
            End If
        End If

        Dim dbConnection As New SwDbConnection(params.DatabaseFileName)
        Dim dbCommand As SwDbCommand = dbConnection.Open(strError)

        If strError <> String.Empty Then
            GoTo EndTry
        End If

        strSql = "DELETE * FROM Blocks"
        dbCommand.ExecuteNonQuery(strSql, strError)
        strSql = "DELETE * FROM BlockAttributes"
        dbCommand.ExecuteNonQuery(strSql, strError)

        strError = ParseGcmBlockData(dbCommand, params.SourceFileName, params.PbStatus, intBlockFormat)
        If strError <> String.Empty Then
            GoTo CloseConnection
        End If

        If intBlockFormat = VeltaLiaAsdBlockFormat.LcmLogFile Then
            params.FileType = PmConstants.CustomerOrderFileType.LcmText
        Else
            params.FileType = PmConstants.CustomerOrderFileType.GcmText
        End If

        strSql = "SELECT COUNT(*) FROM Blocks"
        params.BlockCount = dbCommand.ExecuteScalarInteger(strSql, strError)
        If strError <> String.Empty Then
            GoTo CloseConnection
        End If

        strSql = "UPDATE [Parameters] SET DeviceType = " & SwString.StrSqlParam(PmConstants.VeltaLiaAsdBlockFormatToDeviceTypeString(intBlockFormat)) & "IsComplete = True, VersionBlockParser = " & SwString.StrSqlParam(VersionBlockParser, True)
        dbCommand.ExecuteNonQuery(strSql, strError)
        If strError <> "" Then
            strError = SwString.StrSqlErrorMsg("Unable to UPDATE Parameters", strError, strSql)
            GoTo EndTry
        End If

CloseConnection:
        dbConnection.Close()

EndTry:

        params.SystemError = strError
        Return params.SystemError = String.Empty
    End Function

    Private Shared Function ParseGcmBlockData(ByVal swCmd As SwDbCommand, ByVal strSourceFile As String, ByVal pbStatus As ProgressBar, ByRef intBlockFormat As VeltaLiaAsdBlockFormat) As String
        Dim strError As String = String.Empty

        intBlockFormat = VeltaLiaAsdBlockFormat.AnyFormat
        Dim strContents As String = SwFile.FileReadAll(strSourceFile, strError)

        If Not strError = String.Empty Then
            GoTo EndTry
        End If

        Dim strLines() As String = SwString.SplitLines(strContents, False)

        Dim strType = String.Empty
        Dim strName As String
        Dim strSql As String

        Dim blnEndOfAttributes As Boolean
        Dim intColonPos As Integer
        Dim intBlockCount As Integer
        Dim strAtt As String
        Dim strAttType As String
        Dim strAttValue As String
        Dim strLine As String

        If Not pbStatus Is Nothing Then
            pbStatus.Value = 0
            pbStatus.Maximum = strLines.Length
        End If

        Dim intReadState As GcmParseState = GcmParseState.LookingForBlockDataHeading
        For intLineNbr As Integer = 0 To strLines.Length - 1
            If Not pbStatus Is Nothing Then pbStatus.Value = intLineNbr
            System.Windows.Forms.Application.DoEvents()

            strLine = strLines(intLineNbr).Trim

            ' -----------------------------------------
            ' In the next line exists the characters C or O, but it is really a "C" or an "O".  
            ' This will test whetherit is an attribute "RESET:" or a new block name or the end of the file.
            ' It determines if the next attribute is valid for the current block type.
            ' -----------------------------------------

            If intReadState = GcmParseState.ReadingAttributes Then
                blnEndOfAttributes = False
                If intLineNbr < strLines.Length - 1 Then
                    Dim strNextLine As String = strLines(intLineNbr + 1).Trim
                    If strNextLine.Length = 0 Then
                        blnEndOfAttributes = False
                    ElseIf strLine.StartsWith("RESET:") OrElse strNextLine.StartsWith("RESET:") Then
                        blnEndOfAttributes = False
                    ElseIf strNextLine.Length > 0 AndAlso strNextLine.Length < 8 Then
                        blnEndOfAttributes = True
                    ElseIf Mid(strNextLine, 6, 1) <> " " OrElse Mid(strNextLine, 7, 1) <> " " Then
                        blnEndOfAttributes = True
                    Else
                        Dim strInputName As String = SwString.StrLeft(strNextLine, 5).Trim
                        Dim drAttribute = GcmStandardAttributeTable.FindRow("LookupKey", strType & ":" & strInputName, strError)
                        If drAttribute Is Nothing Then
                            blnEndOfAttributes = True
                        Else
                            blnEndOfAttributes = False
                        End If
                    End If
                    If blnEndOfAttributes Then
                        intLineNbr += 1
                        strLine &= strLines(intLineNbr).Trim
                    End If
                Else
                    blnEndOfAttributes = False
                End If
            End If

            Select Case intReadState
                Case GcmParseState.LookingForBlockDataHeading
                    If strLine.StartsWith("BLOCK DATA") Then
                        intReadState = GcmParseState.LookingForDeviceName
                    End If

                Case GcmParseState.LookingForDeviceName
                    Dim log As PmAsdBlockLogInfo = ParseNetworkDeviceLine(strLine)
                    If log.IsValid Then
                        If intBlockFormat = VeltaLiaAsdBlockFormat.AnyFormat Then
                            Select Case log.DeviceType
                                Case "GCM"
                                    intBlockFormat = VeltaLiaAsdBlockFormat.GcmLogFile
                                Case "LCM"
                                    intBlockFormat = VeltaLiaAsdBlockFormat.LcmLogFile
                                Case Else
                                    intBlockFormat = VeltaLiaAsdBlockFormat.GcmLogFile
                            End Select
                        End If
                        intReadState = GcmParseState.LookingForBlockName
                    End If

                Case GcmParseState.LookingForBlockName
                    intColonPos = InStr(strLine, ":")
                    If intColonPos > 0 Then
                        strType = SwString.StrLeft(strLine, intColonPos - 1)
                        strName = Mid(strLine, intColonPos + 1)
                        If GcmStandardBlockTable.FindRow("BlockType", strType, strError) Is Nothing Then
                            strError = "Unknown Block Type '" & strType & "' at line " & CStr(intLineNbr)
                            GoTo EndTry
                        Else
                            intBlockCount += 1
                            strSql = "INSERT INTO Blocks (BlockID, BlockType, BlockTypeIndex, BlockName) VALUES (" & SwString.StrSqlParam(intBlockCount) & SwString.StrSqlParam(strType) & SwString.StrSqlParam(0) & SwString.StrSqlParam(strName, True) & ")"
                            swCmd.ExecuteNonQuery(strSql, strError)
                            If strError <> "" Then
                                strError = SwString.StrSqlErrorMsg("Unable to INSERT Block", strError, strSql)
                                GoTo EndTry
                            Else
                                intReadState = GcmParseState.ReadingAttributes
                            End If
                        End If
                    End If

                Case GcmParseState.ReadingAttributes
                    If strLine = String.Empty Then
                        ' When it reads a Block Name and there are no Attributes following
                    Else
                        strAtt = SwString.StrLeft(strLine, 7).Trim
                        If strAtt = "RESET:" Then
                            intReadState = GcmParseState.LookingForBlockDataHeading
                        Else
                            Dim drAtt As DataRow = GcmStandardAttributeTable.FindRow("LookupKey", strType & ":" & strAtt, strError)
                            If drAtt Is Nothing Then
                                strError = "Invalid attribute '" & strAtt & "' for Block Type '" & strType & "' at line " & CStr(intLineNbr)
                                GoTo EndTry
                            Else
                                strAttType = SwDataRow.GetStringValue(drAtt, "AttributeType")
                                strAttValue = Mid(strLine, 30)
                                strSql = "INSERT INTO BlockAttributes (BlockID, AttributeName, AttributeType, AttributeValue) VALUES (" & SwString.StrSqlParam(intBlockCount) & SwString.StrSqlParam(strAtt) & SwString.StrSqlParam(strAttType) & SwString.StrSqlParam(strAttValue, True) & ")"
                                swCmd.ExecuteNonQuery(strSql, strError)
                                If strError <> "" Then
                                    strError = SwString.StrSqlErrorMsg("Unable to INSERT BlockAttribute", strError, strSql)
                                    GoTo EndTry
                                End If
                            End If
                        End If
                    End If
            End Select
        Next

EndTry:

        Return strError
    End Function

    Public Shared Function ParseNetworkDeviceLine(ByVal strLine As String) As PmAsdBlockLogInfo
        Dim err As String = String.Empty
        Dim log As New PmAsdBlockLogInfo
        Dim line As String = SwString.StrLeftBeforeString(strLine, " ")
        Dim arl() As String = line.Split(":"c)
        If arl.Length <> 3 Then
            log.IsValid = False
        Else
            log.NetworkName = arl(0)
            Dim strId As String
            If arl(2) = "LOCAL" Or arl(2) = "L00" Then
                strId = arl(1)
            Else
                strId = arl(2)
            End If
            If Left(strId, 1) = "L" Then
                log.DeviceType = "LCM"
            Else
                log.DeviceType = "GCM"
            End If
            log.DeviceNumber = SwInteger.Parse(Mid(strId, 4))
            log.IsValid = True
        End If
        log.ErrorMessage = err
        Return log
    End Function

    ' -----------------------------------------
    ' Parse a BLK (SQL Server) File
    ' -----------------------------------------

    Private Shared Function ParseBlkFile(ByVal params As BlockParserParameters) As Boolean
        Dim strError As String = String.Empty
        Dim strSql As String
        Dim drParams As DataRow
        Dim dtBlocks As DataTable
        Dim drBlock As DataRow
        Dim dtAtts As DataTable
        Dim drAtt As DataRow
        Dim blnComplete As Boolean
        Dim blnBlocksComplete As Boolean
        Dim blnVeosComplete As Boolean
        Dim intVersionTemplateMdb As Integer
        Dim intBlockId As Integer
        Dim strBlockName As String
        Dim strBlockType As String
        Dim intBlockIndex As Integer
        Dim strAttName As String
        Dim strAttType As String
        Dim strAttValue As String
        Dim strDeviceType As String

        Dim dbConnection2 As SwDbConnection = Nothing
        Dim dbCommand As SwDbCommand
        Dim dbCommand2 As SwDbCommand

        ' ------------------------------
        ' First get the information about the database to see if it is available
        ' ------------------------------

        Dim db1 As New SwDbConnection(SwDbNetProvider.OleDb)
        db1.FileName = params.SourceFileName

        strSql = "SELECT VersionTemplateMdb FROM [Parameters]"
        Dim strVersionError As String = String.Empty
        intVersionTemplateMdb = db1.ExecuteScalarInteger(strSql, strVersionError)
        If intVersionTemplateMdb = 0 Then
            params.FileFormatError = "The .BLK file was not created with the Aldenor NW8000 Comm Utility."
            GoTo EndTryBlk
        End If

        ' ------------------------------
        ' Open the Block Programmer Database and see if it has already been created
        ' ------------------------------

        Dim blnDatabaseExists As Boolean = SwFile.FileExists(params.DatabaseFileName)
        If blnDatabaseExists = False Then
            Dim strTemplate As String = SwFile.ApplicationPathWithTrailingSlash & "Resources\PM Drone Block File Template.mdb"
            params.SystemError = SwFile.FileCopy(strTemplate, params.DatabaseFileName, True)
            If params.SystemError <> "" Then
                GoTo EndTryBlk
            End If
        End If

        dbConnection2 = New SwDbConnection(params.DatabaseFileName)

        strError = Aldenor.Data.SwOleDb.CopyIntoTable(db1.FileName, dbConnection2.FileName, "SELECT * FROM VeoGroups", "VeoGroups")
        If strError <> String.Empty Then
            GoTo EndTryBlk
        End If
        strError = Aldenor.Data.SwOleDb.CopyIntoTable(db1.FileName, dbConnection2.FileName, "SELECT * FROM VeoGroupAttributes", "VeoGroupAttributes")
        If strError <> String.Empty Then
            GoTo EndTryBlk
        End If

        ' -------------------------
        ' If it does exist, open it
        ' -------------------------

        dbCommand2 = dbConnection2.Open(strError)
        If strError <> String.Empty Then
            GoTo EndTryBlk
        End If

        strSql = "DELETE * FROM Blocks"
        dbCommand2.ExecuteNonQuery(strSql, strError)
        strSql = "DELETE * FROM BlockAttributes"
        dbCommand2.ExecuteNonQuery(strSql, strError)

        ' -------------------------
        ' Get the Parameter Information
        ' -------------------------

        dbCommand = db1.Open(strError)

        If strError <> String.Empty Then
            strError = SwString.StrSqlErrorMsg("Unable to open BLK File", strError, strSql)
            GoTo EndTryBlk
        End If

        strSql = "SELECT * FROM [Parameters]"
        drParams = dbCommand.ExecuteDataRow(strSql, "Parameters", strError)
        If drParams Is Nothing Then
            strError = SwString.StrSqlErrorMsg("Unable to get BLK File Parameters", strError, strSql)
            GoTo EndTryBlk
        End If

        blnComplete = SwDataRow.GetBooleanValue(drParams, "IsComplete")
        blnBlocksComplete = SwDataRow.GetBooleanValue(drParams, "IsBlocksComplete")
        blnVeosComplete = SwDataRow.GetBooleanValue(drParams, "IsVeoGroupsComplete")
        If blnComplete = False AndAlso blnBlocksComplete = False Then
            params.FileFormatError = "The Data in the BLK File is not complete"
        Else
            ' ------------------------------
            ' Update the parameters for the Project
            ' ------------------------------

            strSql = "UPDATE [Parameters] SET " & _
                "IsComplete = " & SwString.StrSqlParam(blnComplete, False, True) & _
                "IsBlocksComplete = " & SwString.StrSqlParam(blnBlocksComplete, False, True) & _
                "IsVeoGroupsComplete = " & SwString.StrSqlParam(blnVeosComplete, False, True) & _
                "DeviceType = " & SwString.StrSqlParam(SwDataRow.GetStringValue(drParams, "DeviceType"), False) & _
                "VersionCommUtility = " & SwString.StrSqlParam(SwDataRow.GetIntegerValue(drParams, "VersionCommUtility"), False) & _
                "VersionBlockParser = " & SwString.StrSqlParam(VersionBlockParser, True)
            dbCommand2.ExecuteNonQuery(strSql, strError)
            If strError <> "" Then
                strError = SwString.StrSqlErrorMsg("Unable to UPDATE Parameters", strError, strSql)
            Else
                strDeviceType = SwDataRow.GetStringValue(drParams, "DeviceType")
                Select Case strDeviceType
                    Case "GCM"
                        params.FileType = PmConstants.CustomerOrderFileType.GcmBlk
                    Case "LCM"
                        params.FileType = PmConstants.CustomerOrderFileType.LcmBlk
                    Case "MZ2"
                        params.FileType = PmConstants.CustomerOrderFileType.MzBinary
                    Case "PEM"
                        params.FileType = PmConstants.CustomerOrderFileType.PemBinary
                    Case "LNC"
                        params.FileType = PmConstants.CustomerOrderFileType.LncBlk
                    Case Else
                        strError = "Unrecognized Device Type '" & strDeviceType & "'"
                        GoTo EndTryBlk
                End Select

                ' -------------------------
                ' Get the Blocks
                ' -------------------------

                strSql = "SELECT * FROM Blocks ORDER BY BlockID"
                dtBlocks = db1.ExecuteDataTable(strSql, "Blocks", strError)
                If dtBlocks Is Nothing Then
                    strError = SwString.StrSqlErrorMsg("Unable to get Blocks from BLK File", strError, strSql)
                Else
                    For Each drBlock In dtBlocks.Rows
                        intBlockId = SwDataRow.GetIntegerValue(drBlock, "BlockID")
                        strBlockName = SwDataRow.GetStringValue(drBlock, "BlockName")
                        strBlockType = SwDataRow.GetStringValue(drBlock, "BlockType")
                        intBlockIndex = SwDataRow.GetIntegerValue(drBlock, "BlockTypeIndex")
                        strSql = "INSERT INTO Blocks (BlockID, BlockType, BlockTypeIndex, BlockName) VALUES (" & SwString.StrSqlParam(intBlockId) & SwString.StrSqlParam(strBlockType) & SwString.StrSqlParam(intBlockIndex) & SwString.StrSqlParam(strBlockName, True) & ")"
                        dbCommand2.ExecuteNonQuery(strSql, strError)
                        If strError <> "" Then
                            strError = SwString.StrSqlErrorMsg("Unable to INSERT Block", strError, strSql)
                            GoTo EndTryBlk
                        End If
                    Next

                    ' -------------------------
                    ' Get the Attributes
                    ' -------------------------

                    strSql = "SELECT * FROM BlockAttributes ORDER BY BlockAttributeID"
                    dtAtts = db1.ExecuteDataTable(strSql, "Attributes", strError)
                    If dtAtts Is Nothing Then
                        strError = SwString.StrSqlErrorMsg("Unable to get Block Attributes from BLK File", strError, strSql)
                    Else
                        For Each drAtt In dtAtts.Rows
                            intBlockId = SwDataRow.GetIntegerValue(drAtt, "BlockID")
                            strAttName = SwDataRow.GetStringValue(drAtt, "AttributeName")
                            strAttType = SwDataRow.GetStringValue(drAtt, "AttributeType")
                            strAttValue = SwDataRow.GetStringValue(drAtt, "AttributeValue")
                            strSql = "INSERT INTO BlockAttributes (BlockID, AttributeName, AttributeType, AttributeValue) VALUES (" & SwString.StrSqlParam(intBlockId) & SwString.StrSqlParam(strAttName) & SwString.StrSqlParam(strAttType) & SwString.StrSqlParam(strAttValue, True) & ")"
                            dbCommand2.ExecuteNonQuery(strSql, strError)
                            If strError <> "" Then
                                strError = SwString.StrSqlErrorMsg("Unable to INSERT BlockAttribute", strError, strSql)
                                GoTo EndTryBlk
                            End If
                        Next
                        params.BlockCount = dtBlocks.Rows.Count
                    End If
                End If
            End If
        End If

EndTryBlk:
        If Not db1 Is Nothing Then
            db1.Close()
        End If
        If Not dbConnection2 Is Nothing Then
            dbConnection2.Close()
        End If
        params.SystemError = strError
        Return params.SystemError = String.Empty AndAlso params.FileFormatError = String.Empty
    End Function

    ' -----------------------------------------
    ' Start the utility to convert out of a Microzone binary file format to text
    ' -----------------------------------------

    Private Shared Function ParseMzPemBinaryFile(ByVal params As BlockParserParameters, ByVal intFileType As PmConstants.CustomerOrderFileType) As Boolean
        Dim strType As String
        Dim intFileSizeExpected As Integer
        If intFileType = PmConstants.CustomerOrderFileType.MzBinary Then
            strType = "MZ2"
            intFileSizeExpected = 2072
        ElseIf intFileType = PmConstants.CustomerOrderFileType.PemBinary Then
            strType = "PEM"
            intFileSizeExpected = 578
        Else
            params.SystemError = "Unexpected file format in ParseMzBinaryFile"
            Return False
        End If

        Dim lngFileSize As Long = SwFile.FileSize(params.SourceFileName)
        If lngFileSize <> intFileSizeExpected Then
            params.FileFormatError = "The file is the wrong size.  Expected " & intFileSizeExpected.ToString & " bytes; found " & lngFileSize.ToString
            Return False
        End If

        ' -------------------------------------
        ' Kill any .PEM or .MZ2 files in the C:\PSI\MZ or C:\PSI\PEM directory
        ' -------------------------------------

        Dim strFiles() As String
        strFiles = SwDirectory.DirectoryGetFiles_DEPRECATED("C:\PSI\" & strType, "*." & strType)
        For Each strFile In strFiles
            SwFile.FileDelete(strFile)
        Next

        ' -------------------------------------
        ' Kill any .TXT files in the C:\PSI\MZ or C:\PSI\PEM directory
        ' -------------------------------------

        strFiles = SwDirectory.DirectoryGetFiles_DEPRECATED("C:\PSI\" & strType, "*.TXT")
        For Each strFile In strFiles
            SwFile.FileDelete(strFile)
        Next

        ' -------------------------------------
        ' Copy the MB2 or PEM file to the C:\PSI\MZ or C:\PSI\PEM directory as X.MZ2 or X.PEM
        ' -------------------------------------

        Dim strMz2 As String = "C:\PSI\" & strType & "\CONVERT." & strType
        SwFile.FileCopy(params.SourceFileName, strMz2, True)

        ' -------------------------------------
        ' Convert the file
        ' -------------------------------------

        Dim strResults As String = "C:\PSI\" & strType & "\RESULTS.TXT"
        KillDeadXpsi()
        Dim pConv As Process = Process.Start(SwFile.ApplicationPathWithTrailingSlash & "Resources\ConvertMz2Pem.autoit.exe", strType)

        Dim timeout As Date = Now.AddSeconds(60)
        Do While Now < timeout AndAlso Not SwFile.FileExists(strResults)
            System.Windows.Forms.Application.DoEvents()
        Loop
        Threading.Thread.Sleep(2000)

        timeout = Now.AddSeconds(20)
        Do While Now < timeout AndAlso Not pConv.HasExited
            System.Windows.Forms.Application.DoEvents()
        Loop
        If Not SwFile.FileExists(strResults) Then
            Dim intDeadKilled As Integer = KillDeadXpsi()
            params.SystemError = "Unable to Convert MZ/PEM Binary File. XPSI timed out.  Killed " & intDeadKilled.ToString & " processes"
            Return False
        Else
            Dim intDeadKilled As Integer = KillDeadXpsi()
            SwFile.FileDelete(strMz2)
            If Not SwFile.FileExists(strResults) Then
                params.SystemError = "Unable to Convert MZ/PEM Binary File"
                Return False
            Else
                params.FileContents = SwFile.FileReadAll(strResults)
                SwFile.FileDelete(strResults)
                Return True
            End If
        End If
    End Function

    Private Shared Function KillDeadXpsi() As Integer
        Dim intNbrLeftOpen As Integer
        Dim arlProcesses() As Process
        Try
            arlProcesses = Process.GetProcessesByName("ntvdm")
        Catch ex As Exception
            Return 0
        End Try

        If Not arlProcesses Is Nothing Then
            For Each runningProcess As Process In arlProcesses
                Try
                    If runningProcess.MainWindowTitle.ToUpper = "XPSI.EXE" Then
                        runningProcess.Kill()
                        intNbrLeftOpen += 1
                    End If
                Catch ex As Exception

                End Try
            Next
        End If
        Return intNbrLeftOpen
    End Function

#End Region

End Class
