' Holds the logic blocks of one device or context and builds them from a worksheet or DataTable.
' In the sheet, a row with a LogicBlockName starts a block, and the rows that follow with a blank
' name add members to it. Add links each block back to this list, which lets a block compute its
' full name from the list's parent device. The list also delegates namespace expansion to that
' device, and it validates all of its blocks by collecting each block's messages.
Imports System.Collections.Generic
Imports Aldenor.Data
Imports Aldenor.Qt.Node.Devices

Namespace PmToBeMoved
Public Class PmLogicBlockList
    Inherits List(Of PmLogicBlock)

    ''' <summary>
    ''' When this is Nothing, FullName returns an empty string and ExpandLpidWithNamespace returns
    ''' its input unchanged.
    ''' </summary>
    Public ParentDevice As VeltaLiaDeviceNode = Nothing
    Public Context As PmLogicBlockListContext = PmLogicBlockListContext.Unknown

    Public Sub New(ByVal intContext As PmLogicBlockListContext)
        Me.Context = intContext
    End Sub

    ''' <summary>
    ''' Each block is cloned and put into the new list through Add. Add sets the clone's
    ''' ParentBlockList to the new list.
    ''' </summary>
    Public Function Clone() As PmLogicBlockList
        Dim listClone As New PmLogicBlockList(Me.Context)
        For Each pmLogicBlock As PmLogicBlock In Me
            listClone.Add(pmLogicBlock.Clone(Me))
        Next

        Return listClone
    End Function

    ''' <summary>
    ''' Hides List.Add so that blocks added through this type get their ParentBlockList set. Calls
    ''' made through a List(Of PmLogicBlock) reference reach the base Add and skip this step.
    ''' </summary>
    Public Overloads Sub Add(ByVal block As PmLogicBlock)
        MyBase.Add(block)

        block.ParentBlockList = Me
    End Sub

    ''' <summary>
    ''' Adds clones rather than the source blocks, so the blocks in the source list keep their own
    ''' parent.
    ''' </summary>
    Public Overloads Sub AddRange(ByVal list As PmLogicBlockList)
        For Each block As PmLogicBlock In list
            Me.Add(block.Clone(Me))
        Next
    End Sub

    Public Function FullName() As String
        If Me.ParentDevice IsNot Nothing Then
            Return Me.ParentDevice.Name.Value
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns the first match, ignoring case, or Nothing. The name must not be Nothing.
    ''' </summary>
    Public Function FindByLogicBlockName(ByVal strLogicBlockName As String) As PmLogicBlock
        strLogicBlockName = strLogicBlockName.ToLower
        For Each pmLogicBlock As PmLogicBlock In Me
            If pmLogicBlock.LogicBlockName.ToLower = strLogicBlockName Then
                Return pmLogicBlock
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' BACnet devices use their own expansion. Without a parent device, boolExpanded is left as the
    ''' caller passed it.
    ''' </summary>
    Public Function ExpandLpidWithNamespace(ByVal strLpid As String, ByRef boolExpanded As Boolean) As String

        If Me.ParentDevice IsNot Nothing Then
            If Me.ParentDevice.IsBacnetDevice Then
                Return Me.ParentDevice.CastToBacnetDevice.ExpandLpidWithNamespace(strLpid, boolExpanded)
            Else
                Return Me.ParentDevice.ExpandLpidWithNamespace(strLpid, boolExpanded)
            End If
        Else
            Return strLpid
        End If
    End Function


#Region " Load from Excel "

    ''' <summary>
    ''' Opens a connection on the workbook file and hands off to LoadFromDatabase.
    ''' </summary>
    Public Shared Function LoadFromExcel(ByVal strXlsFileName As String, ByVal strXlsWorksheetName As String, ByVal intContext As PmLogicBlockListContext, ByRef strError As String) As PmLogicBlockList
        Dim dbConnection As New SwDbConnection(strXlsFileName)

        Return PmLogicBlockList.LoadFromDatabase(dbConnection, strXlsWorksheetName, intContext, strError)
    End Function

    Public Shared Function LoadFromDatabase(ByVal conn As SwDbConnection, ByVal strXlsWorksheetName As String, ByVal intContext As PmLogicBlockListContext, ByRef strError As String) As PmLogicBlockList
        'worksheet names cannot contain a closing bracket
        If InStr(strXlsWorksheetName, "]") > 0 Then
            strError = "Invalid worksheet name '" & strXlsWorksheetName & "'"
            Return Nothing
        End If

        ' Excel sheets are queried as "[Name$]", so "Logic" becomes "SELECT * FROM [Logic$]". The
        ' bracket check above keeps the name from closing the bracket early.
        Dim strQuery As String = "SELECT * FROM [" & strXlsWorksheetName & "$]"
        Dim dtLogicRows As DataTable = conn.ExecuteDataTable(strQuery, "LogicRows", strError)

        ' A Nothing table means the query failed. The method returns Nothing and leaves whatever
        ' strError the connection call set.
        If dtLogicRows Is Nothing Then Return Nothing

        Return PmLogicBlockList.LoadFromDataTable(dtLogicRows, intContext, strError)
    End Function

    ''' <summary>
    ''' Rows must be grouped under their block. For example, rows (Avg, Input1), (blank, Input2),
    ''' (blank, blank), (Sp1, DefaultValue) give block Avg with members Input1 and Input2, and block
    ''' Sp1 with DefaultValue.
    ''' </summary>
    Public Shared Function LoadFromDataTable(ByVal dtLogicRows As DataTable, ByVal intContext As PmLogicBlockListContext, ByRef strError As String) As PmLogicBlockList
        Dim listLogicBlocks As New PmLogicBlockList(intContext)

        Dim iRow As Integer = 0
        While iRow <= dtLogicRows.Rows.Count - 1
            Dim drLogicRow As DataRow = dtLogicRows.Rows(iRow)

            Dim strLogicBlockName As String = SwDataRow.GetStringValue(drLogicRow, "LogicBlockName", "", "")
            If strLogicBlockName = String.Empty Then
                ' The reported row is iRow + 2, one for zero-based indexing and one for the
                ' sheet's header row, so index 0 is reported as row 2. Parsing stops here, but the
                ' partly built list is still returned, so callers must check strError as well as
                ' the result.
                strError = "On Row " & (iRow + 2).ToString & ": expected a LogicBlockName"
                Exit While

            Else
                Dim pmLogicBlock As New PmLogicBlock(drLogicRow)
                ' The block's own row always supplies its first member.
                pmLogicBlock.Members.Add(New PmLogicBlockMember(drLogicRow))

                'Eat more member rows
                Do While iRow < dtLogicRows.Rows.Count - 1 AndAlso SwDataRow.GetStringValue(dtLogicRows.Rows(iRow + 1), "LogicBlockName", "", "") = String.Empty
                    'increment row for next iteration
                    iRow += 1

                    'within block, skip rows with blank property name (only property name is used to determine member-ship of block)
                    If SwDataRow.GetStringValue(dtLogicRows.Rows(iRow), "PropertyName", "", "") <> String.Empty Then
                        ' The member's name comes from the MemberName column first and falls back
                        ' to PropertyName.
                        pmLogicBlock.Members.Add(New PmLogicBlockMember(dtLogicRows.Rows(iRow)))
                    End If
                Loop

                listLogicBlocks.Add(pmLogicBlock)
            End If

            ' The inner loop leaves iRow on the last member row it consumed, so this steps to the
            ' next block's first row.
            iRow = iRow + 1
        End While

        Return listLogicBlocks
    End Function

#End Region

#Region " Validation "

    ''' <summary>
    ''' Validates every block, even after an earlier one fails, and each block's Validated flag is
    ''' updated. Messages are returned in block order.
    ''' </summary>
    Public Function ValidateTypesAndMembers() As List(Of String)
        Dim listMessages As New List(Of String)

        For Each pmLogicBlock As PmLogicBlock In Me
            Dim listSubMessages As List(Of String) = pmLogicBlock.ValidateTypeAndMembers

            If listSubMessages.Count > 0 Then
                listMessages.AddRange(listSubMessages)
            End If
        Next

        Return listMessages
    End Function

#End Region

End Class
End Namespace
