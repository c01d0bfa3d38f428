' Reads supersede rules from Excel worksheets. A rule says how a given GCM block or attribute is
' handled: ignored, linked to an LPID, omitted from a device page or logic, or made a page root.
' SupersedesTable queries one worksheet, adds a computed lookup key column, checks that every
' row's Action text is known, and answers key lookups. SupersedesTableEntry wraps one result row
' and reads its columns. SupersedesTableList searches several tables in order and wraps the first
' row found. LoadFromDatabase must succeed on a table before FindByGcmBlock is called on it,
' because the lookup table is created there.
Imports Aldenor.Data
Imports Aldenor.Xml
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Devices.Asd.Asd54Module
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks

Namespace PmToBeMoved
Public Class Supersedes
    ''' <summary>
    ''' Action produces only IgnoreBlock, IgnoreAttribute, LinkToLpid, OmitDeviceLogic,
    ''' OmitDevicePage, SetPageRootBlock or Unknown. Unknown marks unrecognised text.
    ''' </summary>
    Enum SupersedeAction
        Unknown = 0
        IgnoreBlock
        IgnoreAttribute
        LinkToLpid
        OmitDevicePage
        OmitDeviceLogic
        SetPageRootBlock
        OmitLoFeFromDevicePage
        DebugBreak
    End Enum

    Class SupersedesTable
        Private GcmLookupTable As SwLookupTable

        Function LoadFromDatabase(ByVal strXlsFileName As String, ByVal strXlsWorksheetName As String) As String
            Dim strError As String = String.Empty
            Dim db As New SwDbConnection(strXlsFileName)
            ' The key joins four columns with ":", in the same format that FindByGcmBlock builds.
            ' Any "]" is stripped from the sheet name because it would close the bracketed
            ' identifier, and the "$" suffix addresses a worksheet in the Excel data source.
            Dim strSql As String = "SELECT *, GcmName + ':' + GcmBlockType + ':' + GcmBlockName + ':' + GcmAttributeName AS GcmLookupKey FROM [" & Replace(strXlsWorksheetName, "]", "") & "$]"
            Dim dt As DataTable = db.ExecuteDataTable(strSql, "Schedules", strError)
            If dt Is Nothing Then
                Return strError
            End If
            ' The lookup table is set before any row is checked, so lookups work on the loaded
            ' data even when validation later fails.
            GcmLookupTable = New SwLookupTable(dt)
            GcmLookupTable.IgnoreErrors = True

            ' Stops at the first row whose Action is unrecognised and returns that row's message.
            ' Rows after it are not checked.
            For Each dr As DataRow In dt.Rows
                Dim supersede As New SupersedesTableEntry(dr)

                Dim action As SupersedeAction = supersede.Action(strError)
                If action = SupersedeAction.Unknown Then
                    Return strError
                End If
            Next

            Return strError
        End Function

        Public Function FindByGcmBlock(ByVal strGcmName As String, ByVal strGcmBlockType As String, ByVal strGcmBlockName As String, Optional ByVal strGcmAttributeName As String = "*") As DataRow
            ' Example: "G1", "AI", "B3" and the default attribute give the key "G1:AI:B3:*".
            Dim strLookupKey As String = strGcmName & ":" & strGcmBlockType & ":" & strGcmBlockName & ":" & strGcmAttributeName

            Return GcmLookupTable.FindRow("GcmLookupKey", strLookupKey)
        End Function

    End Class

    Class SupersedesTableEntry
        Private DataRow As DataRow

        Sub New(ByVal dr As DataRow)
            DataRow = dr
        End Sub

        Public ReadOnly Property ActionString() As String
            Get
                Return SwDataRow.GetStringValue(DataRow, "Action")
            End Get
        End Property

        Public ReadOnly Property Note() As String
            Get
                Return SwDataRow.GetStringValue(DataRow, "Note")
            End Get
        End Property

        Public ReadOnly Property LinkToLpid() As String
            Get
                Return SwDataRow.GetStringValue(DataRow, "LinkToLpid")
            End Get
        End Property

        Public ReadOnly Property DisplayString() As String
            Get
                Return SwDataRow.GetStringValue(DataRow, "GcmBlockType") & ":" & SwDataRow.GetStringValue(DataRow, "GcmBlockName") & ":" & SwDataRow.GetStringValue(DataRow, "GcmAttributeName") & " (" & Note & ")"
            End Get
        End Property

        Public Function Action(Optional ByRef strError As String = "") As SupersedeAction
            Dim strAction As String = SwDataRow.GetStringValue(DataRow, "Action")

            ' Lower-cases the text and removes spaces, so "Link To" becomes "linkto" and maps to
            ' LinkToLpid, and "Ignore Block" maps to IgnoreBlock.
            Select Case (strAction.ToLower.Replace(" ", ""))
                Case "ignoreblock"
                    Return SupersedeAction.IgnoreBlock
                Case "ignoreattribute"
                    Return SupersedeAction.IgnoreAttribute
                Case "linkto"
                    Return SupersedeAction.LinkToLpid
                Case "omitdevicelogic"
                    Return SupersedeAction.OmitDeviceLogic
                Case "omitdevicepage"
                    Return SupersedeAction.OmitDevicePage
                Case "setpagerootblock"
                    Return SupersedeAction.SetPageRootBlock
                Case Else
                    ' strError is written only for unrecognised text. A recognised action leaves
                    ' it as the caller passed it.
                    strError = "Unknown Superse Table Action '" & strAction & "' for entry " & DisplayString
                    Return SupersedeAction.Unknown
            End Select
        End Function
    End Class

    Class SupersedesTableList
        Inherits List(Of SupersedesTable)

        Public Function FindByGcmBlock(ByVal strGcmName As String, ByVal strGcmBlockType As String, ByVal strGcmBlockName As String, Optional ByVal strGcmAttributeName As String = "*") As SupersedesTableEntry
            ' Tables are searched in list order, so a match in an earlier table hides any match in
            ' a later one.
            For Each SupersedesTable As SupersedesTable In Me
                Dim dr As DataRow = SupersedesTable.FindByGcmBlock(strGcmName, strGcmBlockType, strGcmBlockName, strGcmAttributeName)
                If dr IsNot Nothing Then
                    Return New SupersedesTableEntry(dr)
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Same search as the overload above, with the block type and block name taken from the
        ''' block node's values.
        ''' </summary>
        Public Function FindByGcmBlock(ByVal strGcmName As String, ByVal block As VeltaLiaAsdBlockNode, Optional ByVal strGcmAttributeName As String = "*") As SupersedesTableEntry
            For Each SupersedesTable As SupersedesTable In Me
                Dim dr As DataRow = SupersedesTable.FindByGcmBlock(strGcmName, block.BlockType.Value, block.BlockName.Value, strGcmAttributeName)
                If dr IsNot Nothing Then
                    Return New SupersedesTableEntry(dr)
                End If
            Next

            Return Nothing
        End Function
    End Class
End Class
End Namespace
