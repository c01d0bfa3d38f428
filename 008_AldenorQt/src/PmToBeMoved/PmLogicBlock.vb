' Holds one logic block read from a spreadsheet row, together with its members, and turns its
' free-text type name and member names into typed values. The block list's loader builds each
' block from its first row and adds member rows after it. ValidateTypeAndMembers first maps
' LogicBlockTypeName to a PmLogicBlockType. It then classifies each member as Parameter, Input or
' Output, either by a per-type list of fixed names or by stripping a name prefix. Default-output
' lookups only match members whose type is already Output, so they depend on validation or on the
' typed member constructor having run. The owning PmLogicBlockList supplies the device part of the
' block's full name.
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Types
Imports System.Collections.Generic
Imports Aldenor.Data
Imports System.Xml


Namespace PmToBeMoved
Public Class PmLogicBlock
    Public LogicBlockName As String = String.Empty
    Public LogicBlockTypeName As String = String.Empty
    ''' <summary>
    ''' Stays at its default value until ValidateType maps LogicBlockTypeName onto it.
    ''' </summary>
    Public LogicBlockType As PmLogicBlockType
    Public LogicContainerSwid As String = String.Empty
    Public X As Integer
    Public Y As Integer
    Public Members As New PmLogicBlockMemberList
    ''' <summary>
    ''' Set by PmLogicBlockList.Add or by Clone; LogicBlockFullName reads it to prefix the device
    ''' name.
    ''' </summary>
    Public ParentBlockList As PmLogicBlockList
    ''' <summary>
    ''' True only when the most recent ValidateTypeAndMembers call produced no messages.
    ''' </summary>
    Public Validated As Boolean
    Public MessageList As New PmLogicBlockMessageList

    Public PmGenXmlElement As XmlElement

    ''' <summary>
    ''' Used only by Clone, so outside code has to build blocks from a data row.
    ''' </summary>
    Private Sub New()
        'default for Clone()
    End Sub

    ''' <summary>
    ''' Reads only the block-level columns, passing empty strings or 0 as the fallbacks. The loader
    ''' adds the first member from this same row separately.
    ''' </summary>
    Public Sub New(ByVal drLogicRow As DataRow)
        Me.LogicBlockName = SwDataRow.GetStringValue(drLogicRow, "LogicBlockName", "", "")
        Me.LogicBlockTypeName = SwDataRow.GetStringValue(drLogicRow, "LogicBlockType", "", "")
        Me.LogicContainerSwid = SwDataRow.GetStringValue(drLogicRow, "LogicContainerSwid", "", "")
        Me.X = SwDataRow.GetIntegerValue(drLogicRow, "X", 0, 0)
        Me.Y = SwDataRow.GetIntegerValue(drLogicRow, "Y", 0, 0)
    End Sub

    ''' <summary>
    ''' Copies the scalar fields and gives the copy its own member objects. It attaches the copy to
    ''' listParentBlockList but does not add it there; the caller adds it, and PmLogicBlockList.Add
    ''' then sets the parent again.
    ''' </summary>
    Public Function Clone(ByVal listParentBlockList As PmLogicBlockList) As PmLogicBlock
        Dim logicBlock As New PmLogicBlock
        logicBlock.LogicBlockName = Me.LogicBlockName
        logicBlock.LogicBlockTypeName = Me.LogicBlockTypeName
        logicBlock.LogicBlockType = Me.LogicBlockType
        logicBlock.LogicContainerSwid = Me.LogicContainerSwid
        logicBlock.X = Me.X
        logicBlock.Y = Me.Y
        logicBlock.Validated = Me.Validated

        ' The copy gets separate member objects, so renames made when validating the copy leave
        ' the source block's members as they were.
        logicBlock.Members = Me.Members.Clone

        logicBlock.ParentBlockList = listParentBlockList

        Return logicBlock
    End Function


#Region " Logic Block Properties "

    ''' <summary>
    ''' Example: with a parent device named "AHU1" and block name "Avg" the result is "AHU1.Avg".
    ''' With no parent list, or a parent whose FullName is empty, the result is just "Avg".
    ''' </summary>
    Public Function LogicBlockFullName() As String
        Dim strResult As String = String.Empty

        If Me.ParentBlockList IsNot Nothing Then
            strResult = Me.ParentBlockList.FullName
            If strResult <> String.Empty Then
                strResult &= "."
            End If
        End If

        strResult &= Me.LogicBlockName

        Return strResult
    End Function

    ''' <summary>
    ''' A blank name returns the default output unless the flag is False. In that case the blank
    ''' name is searched as an ordinary member name.
    ''' </summary>
    Public Function GetMember(ByVal strMemberName As String, Optional ByVal boolAssumeBlankDenotesDefaultOutput As Boolean = True) As PmLogicBlockMember
        If strMemberName = String.Empty AndAlso boolAssumeBlankDenotesDefaultOutput = True Then
            Return Me.Members.FindDefaultOutput
        Else
            Return Me.Members.FindByMemberName(strMemberName)
        End If
    End Function

    ''' <summary>
    ''' Returns Unknown when no member matches, so callers do not need a Nothing check.
    ''' </summary>
    Public Function GetMemberDataType(ByVal strMemberName As String, Optional ByVal boolAssumeBlankDenotesDefaultOutput As Boolean = True) As VeltaLiaEngineeringPointDataType
        Dim pmLogicBlockMember As PmLogicBlockMember = Me.GetMember(strMemberName, boolAssumeBlankDenotesDefaultOutput)

        If pmLogicBlockMember Is Nothing Then
            Return VeltaLiaEngineeringPointDataType.Unknown
        Else
            Return pmLogicBlockMember.MemberDataType
        End If
    End Function

#End Region

#Region " Validation "

    ''' <summary>
    ''' Sets LogicBlockType as a side effect, including Unknown on failure. It returns an empty
    ''' string on success or a message otherwise. The name is lowercased and trimmed, so "
    ''' Math.Average " matches. Several aliases map to one value: "fstofp", "conversion.fstofp" and
    ''' "nr2.conversion.fstofp" all give Nr2ConversionFsToFp.
    ''' </summary>
    Private Function ValidateType() As String

        Select Case LogicBlockTypeName.ToLower.Trim
            Case "localanalogsetpoint"
                LogicBlockType = PmLogicBlockType.LocalAnalogSetpoint

            Case "localbinarysetpoint"
                LogicBlockType = PmLogicBlockType.LocalBinarySetpoint

            Case "gcm.tstat"
                LogicBlockType = PmLogicBlockType.GcmTstat

            Case "math.average", "average"
                LogicBlockType = PmLogicBlockType.MathAverage

            Case "nr2.conversion.fstofp", "conversion.fstofp", "fstofp"
                LogicBlockType = PmLogicBlockType.Nr2ConversionFsToFp

            Case "nr2.conversion.bstobp", "conversion.bstobp", "bstobp"
                LogicBlockType = PmLogicBlockType.Nr2ConversionBsToBp

            Case "nr2.binaryoverride", "binaryoverride"
                LogicBlockType = PmLogicBlockType.Nr2BinaryOverride

            Case Else
                LogicBlockType = PmLogicBlockType.Unknown
                Return "Unknown Logic Block Type Name '" & LogicBlockTypeName & "'"
        End Select

        Return String.Empty
    End Function


    ''' <summary>
    ''' If the type is unknown, the members are left unclassified and only the type message is
    ''' returned.
    ''' </summary>
    Public Function ValidateTypeAndMembers() As List(Of String)
        Dim listMessages As New List(Of String)
        Dim strError As String

        strError = Me.ValidateType
        If strError <> String.Empty Then
            listMessages.Add("Logic Block '" & Me.LogicBlockName & "': " & strError)

        Else

            ' Both arrays start empty, so a type with no fixed names of one kind simply never
            ' matches against it.
            Dim asParameterMembers() As String = {}
            Dim asInputMembers() As String = {}

            Select Case Me.LogicBlockType
                Case PmLogicBlockType.LocalAnalogSetpoint
                    asParameterMembers = New String() {"DefaultValue"}

                Case PmLogicBlockType.LocalBinarySetpoint
                    asParameterMembers = New String() {"DefaultValue"}

                Case PmLogicBlockType.GcmTstat
                    asParameterMembers = New String() {"MINSP", "ACT"}
                    asInputMembers = New String() {"SP", "AINP", "INDIF"}

                Case PmLogicBlockType.MathAverage
                    Dim iCnt As Integer
                    ' Sizes the array to 16 slots and fills them with "Input1" through "Input16".
                    ReDim asInputMembers(16 - 1)
                    For iCnt = 1 To 16
                        asInputMembers(iCnt - 1) = "Input" & iCnt
                    Next

                Case PmLogicBlockType.Nr2ConversionFsToFp, PmLogicBlockType.Nr2ConversionBsToBp
                    asInputMembers = New String() {"Input"}


                Case PmLogicBlockType.Nr2BinaryOverride
                    asInputMembers = New String() {"executeTrigger", "overrideTrigger"}

                Case Else
                    Debugger.Break()
            End Select

            ' Checks run in this order: exact parameter names, then exact input names, then
            ' prefixes. Prefix matching ignores case and renames the member in place. Mid is
            ' 1-based, so "Input.Temp" becomes Mid(name, 7) = "Temp" and "in.Temp" becomes
            ' Mid(name, 4) = "Temp".
            For Each pmLogicBlockMember As PmLogicBlockMember In Me.Members
                If StringArrayContainsCaseInsensitive(asParameterMembers, pmLogicBlockMember.MemberName) Then
                    pmLogicBlockMember.MemberType = PmLogicBlockMemberType.Parameter

                ElseIf StringArrayContainsCaseInsensitive(asInputMembers, pmLogicBlockMember.MemberName) Then
                    pmLogicBlockMember.MemberType = PmLogicBlockMemberType.Input

                ElseIf pmLogicBlockMember.MemberName.ToLower.StartsWith("input.") Then
                    pmLogicBlockMember.MemberName = Mid(pmLogicBlockMember.MemberName, 7)
                    pmLogicBlockMember.MemberType = PmLogicBlockMemberType.Input

                ElseIf pmLogicBlockMember.MemberName.ToLower.StartsWith("in.") Then
                    pmLogicBlockMember.MemberName = Mid(pmLogicBlockMember.MemberName, 4)
                    pmLogicBlockMember.MemberType = PmLogicBlockMemberType.Input

                ElseIf pmLogicBlockMember.MemberName.ToLower.StartsWith("output.") Then
                    pmLogicBlockMember.MemberName = Mid(pmLogicBlockMember.MemberName, 8)
                    pmLogicBlockMember.MemberType = PmLogicBlockMemberType.Output

                ElseIf pmLogicBlockMember.MemberName.ToLower.StartsWith("out.") Then
                    pmLogicBlockMember.MemberName = Mid(pmLogicBlockMember.MemberName, 5)
                    pmLogicBlockMember.MemberType = PmLogicBlockMemberType.Output

                ElseIf pmLogicBlockMember.MemberName.ToLower.StartsWith("param.") Then
                    pmLogicBlockMember.MemberName = Mid(pmLogicBlockMember.MemberName, 7)
                    pmLogicBlockMember.MemberType = PmLogicBlockMemberType.Parameter

                ElseIf pmLogicBlockMember.MemberName.ToLower.StartsWith("p.") Then
                    pmLogicBlockMember.MemberName = Mid(pmLogicBlockMember.MemberName, 3)
                    pmLogicBlockMember.MemberType = PmLogicBlockMemberType.Parameter

                Else
                    ' The loop keeps going after this, so one message is added for each unmatched
                    ' member.
                    listMessages.Add("Logic Block '" & Me.LogicBlockName & "': " & "Unrecognized property name '" & pmLogicBlockMember.MemberName & "'")

                End If
            Next

        End If

        ' Reflects only this call, whether it passed or failed.
        Me.Validated = (listMessages.Count = 0)

        Return listMessages
    End Function

    ''' <summary>
    ''' Linear scan comparing lowercased strings. strToFind must not be Nothing, because calling
    ''' ToLower on it would throw.
    ''' </summary>
    Private Function StringArrayContainsCaseInsensitive(ByVal strArray() As String, ByVal strToFind As String) As Boolean
        Dim strArrayItem As String

        strToFind = strToFind.ToLower

        For Each strArrayItem In strArray
            If strArrayItem.ToLower = strToFind Then
                Return True
            End If
        Next

        Return False
    End Function

#End Region

#Region " Component Generation "

    ''' <summary>
    ''' Unlike GetMember, a blank name here always means the default output. On failure it sets
    ''' strError, for example "Unknown output 'Out2' for logic block 'AHU1.Avg'", and returns an
    ''' empty string. On success it returns the member's PmGenOutputSwidEx and leaves strError as it
    ''' was.
    ''' </summary>
    Public Function PmGenUncLinkableSwidEx(ByVal strOutputMemberName As String, ByRef strError As String) As String
        Dim pmLogicBlockMember As PmLogicBlockMember = Nothing

        If strOutputMemberName = String.Empty Then
            pmLogicBlockMember = Me.Members.FindDefaultOutput
        Else
            pmLogicBlockMember = Me.Members.FindByMemberName(strOutputMemberName)
        End If

        If pmLogicBlockMember Is Nothing Then
            strError = "Unknown output '" & strOutputMemberName & "' for logic block '" & Me.LogicBlockFullName & "'"
            Return String.Empty
        Else
            Return pmLogicBlockMember.PmGenOutputSwidEx
        End If
    End Function

#End Region

End Class
End Namespace
