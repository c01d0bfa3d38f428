' Holds the labels of VEO groups: each group's title, view and change levels, and attribute
' descriptions and values. The data can come from two sources. PreLoadFromBlockAttributeTable
' reads label block attributes by tag name, working down from the info object to each group and
' then to each attribute. LoadFromDatabaseVeoTables reads the VeoGroups and VeoGroupAttributes
' tables. If preload runs first, the load can check the table values against the ones already
' held. Every loader returns an error string, where "" means success, and stops at the first
' error.
Imports System.Collections.Generic
Imports Aldenor.Data

Public Class VeltaLiaAsdBlockVeoInfo

    Public WasReadComplete As Boolean
    Public VeoGroupCount As Integer
    ''' <summary>
    ''' Upper bound 10 gives slots 0 through 10; slots above VeoGroupCount stay Nothing.
    ''' </summary>
    Public VeoGroups(10) As VeoGroupInfo

    Public Sub New(ByVal intVeoGroupCount As Integer)
        ' The count is capped at 10 because the loop below is inclusive: a count of 3 fills slots
        ' 0 to 3 (four groups), and a count of 15 becomes 10 and fills all eleven slots.
        VeoGroupCount = Math.Min(intVeoGroupCount, 10)
        For C As Integer = 0 To VeoGroupCount
            VeoGroups(C) = New VeoGroupInfo(C)
        Next
    End Sub

    ''' <summary>
    ''' Loads only rows whose BlockType is LABEL into a lookup table and passes it to the overload
    ''' below; a query error is returned before any group is touched.
    ''' </summary>
    Public Function PreLoadFromBlockAttributeTable(ByVal strDatabaseFileName As String) As String
        Dim strError As String = ""
        Dim dbConnection As SwDbConnection
        dbConnection = New SwDbConnection(SwDbNetProvider.AccessOleDb, "")
        dbConnection.FileName = strDatabaseFileName
        Dim strSql As String = "SELECT BlockTNA, AttributeValue FROM qryBlockAttributes WHERE BlockType = 'LABEL'"
        Dim dtAttributes As DataTable = dbConnection.ExecuteDataTable(strSql, "BlockAttributes", strError)
        If strError <> "" Then Return strError

        Dim ltAttributes As New SwLookupTable(dtAttributes)
        Return PreLoadFromBlockAttributeTable(ltAttributes)
    End Function

    Public Function PreLoadFromBlockAttributeTable(ByVal ltBlockAttributes As SwLookupTable) As String
        Dim strError As String = ""
        ' Walks groups 0 through VeoGroupCount inclusive and stops at the first group that reports
        ' an error, so the groups after it keep their earlier values.
        For C As Integer = 0 To VeoGroupCount
            strError = VeoGroups(C).PreLoadFromBlockAttributeTable(ltBlockAttributes)
            If strError <> "" Then Exit For
        Next
        Return strError
    End Function

    ''' <summary>
    ''' When boolValidateAgainstCurrentValues is set, preloaded values must agree with the tables;
    ''' otherwise the returned message names the group, or the group and attribute, that differs.
    ''' </summary>
    Public Function LoadFromDatabaseVeoTables(ByVal strDatabaseFileName As String, ByVal boolValidateAgainstCurrentValues As Boolean) As String
        Dim strError As String = ""
        Dim dbConnection As SwDbConnection
        dbConnection = New SwDbConnection(SwDbNetProvider.AccessOleDb, "")
        dbConnection.FileName = strDatabaseFileName
        Dim dbCommand As SwDbCommand = dbConnection.Open(strError)

        ' Single-pass loop: each Exit While, including those inside the nested For Each loops,
        ' jumps to the Close below, so a failure at any step still closes the connection.
        While True
            If dbCommand Is Nothing Then Exit While

            Dim strSql As String = "SELECT * FROM VeoGroups ORDER BY VeoGroupNumber"
            Dim dtGroups As DataTable = dbCommand.ExecuteDataTable(strSql, "VeoGroups", strError)
            If strError <> "" Then Exit While

            With dtGroups
                For Each drGroup As DataRow In .Rows

                    Dim intVeoGroupNumber As Integer = SwDataRow.GetIntegerValue(drGroup, "VeoGroupNumber", 0, 0)
                    ' The row's VeoGroupNumber indexes the array directly, so groups are matched
                    ' by number and not by row order.
                    Dim infoGroup As VeoGroupInfo = VeoGroups(intVeoGroupNumber)

                    Dim strTitle As String = SwDataRow.GetStringValue(drGroup, "Title", "", "")
                    ' The title check is skipped when no title was preloaded, so an empty current
                    ' title accepts whatever the table holds.
                    If boolValidateAgainstCurrentValues AndAlso _
                            (infoGroup.Title <> "") AndAlso (infoGroup.Title <> strTitle) Then
                        strError = "The Title of VEO Group #" & intVeoGroupNumber.ToString & _
                                    " in the Block Table does not match the one in the VEO Table"
                        Exit While
                    End If
                    infoGroup.Title = strTitle
                    infoGroup.ViewLevel = SwDataRow.GetIntegerValue(drGroup, "ViewLevel", 0, 0)
                    infoGroup.ChangeLevel = SwDataRow.GetIntegerValue(drGroup, "ChangeLevel", 0, 0)

                    strSql = "SELECT * FROM VeoGroupAttributes WHERE VeoGroupNumber = " & intVeoGroupNumber.ToString & _
                                " ORDER BY VeoAttributeNumber"
                    Dim dtAttributes As DataTable = dbCommand.ExecuteDataTable(strSql, "VeoAttributes", strError)
                    If strError <> "" Then Exit While

                    ' Attribute rows are applied only when the group has exactly 20 of them; with
                    ' any other count the attributes keep their current values, but the group is
                    ' still marked as read.
                    If dtAttributes.Rows.Count = 20 Then
                        For Each drAttribute As DataRow In dtAttributes.Rows
                            Dim intVeoAttributeNumber As Integer = SwDataRow.GetIntegerValue(drAttribute, "VeoAttributeNumber", 0, 0)
                            Dim infoAttribute As VeoGroupAttributeInfo = infoGroup.Attributes(intVeoAttributeNumber)

                            Dim strDescription As String = SwDataRow.GetStringValue(drAttribute, "Description", "", "")
                            ' Unlike the title check, this one runs even when the current
                            ' description is empty, so an attribute with no preloaded label fails
                            ' if the table gives a non-empty description.
                            If boolValidateAgainstCurrentValues AndAlso (infoAttribute.Description <> strDescription) Then
                                strError = "The Description of VEO Group/Attribute #" & intVeoGroupNumber.ToString & _
                                            "/" & intVeoAttributeNumber.ToString & " in the Block Table does not match " & _
                                            "the one in the VEO Table"
                                Exit While
                            End If
                            infoAttribute.Description = strDescription
                            infoAttribute.AttributeValue = SwDataRow.GetStringValue(drAttribute, "AttributeValue", "", "")
                        Next
                    End If
                    infoGroup.WasReadComplete = True
                Next
            End With
            Exit While
        End While

        ' Reached after every early exit as well as after a full read.
        If Not dbConnection Is Nothing Then dbConnection.Close()

        Return strError
    End Function

End Class

''' <summary>
''' A group owns 21 attribute slots, 0 through 20, and each slot points back to it.
''' </summary>
Public Class VeoGroupInfo
    Public WasReadComplete As Boolean
    Public VeoGroupNumber As Integer
    Public Title As String
    Public Attributes(20) As VeoGroupAttributeInfo
    Public ViewLevel As Integer
    Public ChangeLevel As Integer

    Public Sub New(ByVal intVeoGroupNumber As Integer)
        VeoGroupNumber = intVeoGroupNumber
        For C As Integer = 0 To 20
            Attributes(C) = New VeoGroupAttributeInfo(Me, C)
        Next
    End Sub

    ''' <summary>
    ''' Only slots 1 through 20 count here and in DefinedAttributes; slot 0 is built and preloaded
    ''' but never checked.
    ''' </summary>
    Public Function IsDefined() As Boolean
        For C As Integer = 1 To 20
            If Attributes(C).IsDefined Then Return True
        Next
        Return False
    End Function

    Public Function DefinedAttributes() As List(Of VeoGroupAttributeInfo)
        Dim listResults As New List(Of VeoGroupAttributeInfo)
        For C As Integer = 1 To 20
            If Attributes(C).IsDefined Then listResults.Add(Attributes(C))
        Next
        Return listResults
    End Function

    Public Function PreLoadFromBlockAttributeTable(ByVal ltBlockAttributes As SwLookupTable) As String
        Dim strError As String = ""
        Dim drRow As DataRow
        ' Tag names pad the group number to two digits: group 3 looks up "LABEL:VEO03:VWLVL". When
        ' no row matches, the field keeps its current value.
        Dim strTna As String = "LABEL:VEO" & Global.Aldenor.Types.SwString.StrFormatVB6(Me.VeoGroupNumber, "00") & ":VWLVL"
        drRow = ltBlockAttributes.FindRow("BlockTNA", strTna, strError)
        If strError <> "" Then Return strError

        If Not drRow Is Nothing Then Me.ViewLevel = Global.Aldenor.Types.SwInteger.Parse(SwDataRow.GetStringValue(drRow, "AttributeValue", "", ""), 0, "")

        strTna = "LABEL:VEO" & Global.Aldenor.Types.SwString.StrFormatVB6(Me.VeoGroupNumber, "00") & ":CHLVL"
        drRow = ltBlockAttributes.FindRow("BlockTNA", strTna, strError)
        If strError <> "" Then Return strError

        If Not drRow Is Nothing Then Me.ChangeLevel = Global.Aldenor.Types.SwInteger.Parse(SwDataRow.GetStringValue(drRow, "AttributeValue", "", ""), 0, "")

        strTna = "LABEL:VEO" & Global.Aldenor.Types.SwString.StrFormatVB6(Me.VeoGroupNumber, "00") & ":TITLE"
        drRow = ltBlockAttributes.FindRow("BlockTNA", strTna, strError)
        If strError <> "" Then Return strError

        If Not drRow Is Nothing Then Me.Title = SwDataRow.GetStringValue(drRow, "AttributeValue", "", "")

        ' Unlike IsDefined, this preloads all 21 slots, 0 included, and stops at the first failing
        ' attribute.
        For C As Integer = 0 To 20
            strError = Attributes(C).PreLoadFromBlockAttributeTable(ltBlockAttributes)
            If strError <> "" Then Exit For
        Next
        Return strError
    End Function

End Class

Public Class VeoGroupAttributeInfo
    Public VeoBlock As VeoGroupInfo
    Public AttributeNumber As Integer
    Public WasReadComplete As Boolean
    Public Description As String
    Public AttributeValue As String

    Public Sub New(ByVal veoBlock As VeoGroupInfo, ByVal intAttributeNumber As Integer)
        Me.VeoBlock = veoBlock
        Me.AttributeNumber = intAttributeNumber
    End Sub

    ''' <summary>
    ''' An attribute counts as defined unless its description is empty and its value is either empty
    ''' or "NOT DEFINED". For example, "" with "NOT DEFINED" gives False, while the description
    ''' "Speed" gives True whatever the value.
    ''' </summary>
    Public Function IsDefined() As Boolean
        Return Not ((Description = "") AndAlso ((AttributeValue = "") OrElse (AttributeValue = "NOT DEFINED")))
    End Function

    Public Function PreLoadFromBlockAttributeTable(ByVal ltBlockAttributes As SwLookupTable) As String
        Dim strError As String = ""
        Dim drRow As DataRow
        ' The attribute number is not padded: group 3, attribute 7 gives "LABEL:VEO03:ATT7".
        Dim strTna As String = "LABEL:VEO" & Global.Aldenor.Types.SwString.StrFormatVB6(Me.VeoBlock.VeoGroupNumber, "00") & ":ATT" & Me.AttributeNumber.ToString
        drRow = ltBlockAttributes.FindRow("BlockTNA", strTna, strError)
        If strError <> "" Then Return strError

        ' Preload fills only Description; AttributeValue is set only by LoadFromDatabaseVeoTables.
        If Not drRow Is Nothing Then Me.Description = SwDataRow.GetStringValue(drRow, "AttributeValue", "", "")

        Return strError
    End Function

End Class
