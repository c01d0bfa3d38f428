' Holds hour factors keyed by labor code and keeps them in step with a labor code list. Entries
' come from a data row, a semicolon-joined string, the code list itself, or a part row mapped
' through a shared map table. They can then be scaled and summed from other factor lists and
' priced into cost and sell totals using each code's flags and rates. Every lookup goes through
' GetLaborFactor.
Imports System.Data
Imports System.Collections.Generic
Imports Aldenor.Xml
Imports Aldenor.Data
Imports Aldenor.Qt.UI
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Types
Imports Aldenor.Qt.Dx

Namespace Node.Parts

Public Class VeltaLiaLaborCodeFactorList
    Inherits List(Of VeltaLiaLaborCodeFactorNode)

    Private mvarSourceDescription As String
    Public Property SourceDescription() As String
        Get
            Return mvarSourceDescription
        End Get
        Set(ByVal value As String)
            mvarSourceDescription = value
        End Set
    End Property

    ''' <summary>
    ''' Appends one entry per labor code, reading its factor from the row column named by that code;
    ''' existing entries stay, so a second call duplicates codes.
    ''' </summary>
    Public Sub LoadFromDataRow(ByVal dr As DataRow, ByVal listLaborCodes As VeltaLiaLaborCodeList)
        For Each laborCode As VeltaLiaLaborCode In listLaborCodes
            Add(New VeltaLiaLaborCodeFactorNode(laborCode.LaborCode, SwDataRow.GetDoubleValue(dr, laborCode.LaborCode, 0.0, 0.0)))
        Next
    End Sub

    ''' <summary>
    ''' Puts a semicolon after each entry's text, e.g. two entries give "A;B;", the form
    ''' LoadFromString reads back.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strb As New Text.StringBuilder
        For Each n As VeltaLiaLaborCodeFactorNode In Me
            strb.Append(n.ToString() & ";")
        Next
        Return strb.ToString()
    End Function

    ''' <summary>
    ''' Adds to the current entries without clearing; the split drops empty pieces, including the
    ''' one after the trailing semicolon, and pieces for which FromString returns Nothing are
    ''' skipped.
    ''' </summary>
    Public Sub LoadFromString(ByVal strLaborCodeFactorList As String)
        Dim arr As String() = strLaborCodeFactorList.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer
        For i = 0 To arr.Length - 1
            Dim strLaborCodeFactor As String = arr(i)
            Dim oLaborCodeFactor As VeltaLiaLaborCodeFactorNode = VeltaLiaLaborCodeFactorNode.FromString(strLaborCodeFactor)
            If Not oLaborCodeFactor Is Nothing Then
                Add(oLaborCodeFactor)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds new nodes from each entry's code and factor values rather than adding the same node
    ''' objects.
    ''' </summary>
    Public Function Clone() As VeltaLiaLaborCodeFactorList
        Dim listClone As New VeltaLiaLaborCodeFactorList
        For Each n As VeltaLiaLaborCodeFactorNode In Me
            Dim newFactor As New VeltaLiaLaborCodeFactorNode(n.LaborCode.Value, n.LaborFactor.Value)
            listClone.Add(newFactor)
        Next
        Return listClone
    End Function

    ''' <summary>
    ''' Linear scan for the first entry with that code, or Nothing; with duplicate codes only the
    ''' first is ever read or changed.
    ''' </summary>
    Public Function GetLaborFactor(ByVal strLaborCode As String) As VeltaLiaLaborCodeFactorNode
        For Each lc As VeltaLiaLaborCodeFactorNode In Me
            If lc.LaborCode.Value = strLaborCode Then
                Return lc
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The default tells a missing code apart from a stored zero, e.g. passing -1 returns -1 only
    ''' when the code has no entry.
    ''' </summary>
    Public Function GetLaborFactorValue(ByVal strLaborCode As String, Optional ByVal dblDefault As Double = 0.0) As Double
        Dim laborCode As VeltaLiaLaborCodeFactorNode = GetLaborFactor(strLaborCode)
        If laborCode Is Nothing Then
            Return dblDefault
        Else
            Return laborCode.LaborFactor.Value
        End If
    End Function

    ''' <summary>
    ''' Overwrites an existing factor rather than adding to it; a missing code is appended only when
    ''' boolCreateIfNotExist is True, otherwise nothing happens.
    ''' </summary>
    Public Sub SetLaborFactorValue(ByVal strLaborCode As String, ByVal dblLaborFactor As Double, ByVal boolCreateIfNotExist As Boolean)
        Dim laborCode As VeltaLiaLaborCodeFactorNode = GetLaborFactor(strLaborCode)
        If Not laborCode Is Nothing Then
            laborCode.LaborFactor.Value = dblLaborFactor
        Else
            If Not boolCreateIfNotExist Then
                Return
            End If
            laborCode = New VeltaLiaLaborCodeFactorNode(strLaborCode, dblLaborFactor)
            Me.Add(laborCode)
        End If
    End Sub

    ''' <summary>
    ''' Sums only codes whose labor code allows this kind of hours: IncludeMaterialHours when
    ''' boolIsMaterialHours is True, IncludePointHours otherwise. Each source code is read from
    ''' laborCodes without a Nothing check, so it must be present there.
    ''' </summary>
    Public Sub AddLaborFactorValues(ByVal laborCodes As VeltaLiaLaborCodeList, _
    ByVal listAddFrom As VeltaLiaLaborCodeFactorList, _
    ByVal dblMultiplyBy As Double, _
    ByVal boolIsMaterialHours As Boolean)
        For Each oFactorToAdd As VeltaLiaLaborCodeFactorNode In listAddFrom
            Dim oLaborCode As VeltaLiaLaborCode = laborCodes.FindByLaborCode(oFactorToAdd.LaborCode.Value)
            If boolIsMaterialHours AndAlso Not oLaborCode.IncludeMaterialHours Then
                Continue For
            ElseIf Not boolIsMaterialHours AndAlso Not oLaborCode.IncludePointHours Then
                Continue For
            End If
            Dim lcf As VeltaLiaLaborCodeFactorNode = GetLaborFactor(oFactorToAdd.LaborCode.Value)
            If lcf Is Nothing Then
                lcf = New VeltaLiaLaborCodeFactorNode(oFactorToAdd.LaborCode.Value, 0.0)
                Add(lcf)
            End If
            ' A missing target starts at zero; e.g. existing 2.0 plus source 1.5 with
            ' dblMultiplyBy 3 gives 6.5.
            lcf.LaborFactor.Value += oFactorToAdd.LaborFactor.Value * dblMultiplyBy
        Next
    End Sub

    ''' <summary>
    ''' Same accumulation without the hours filter, so every source code is added.
    ''' </summary>
    Public Sub AddLaborFactorValues( _
    ByVal listAddFrom As VeltaLiaLaborCodeFactorList, _
    ByVal dblMultiplyBy As Double)
        For Each oFactorToAdd As VeltaLiaLaborCodeFactorNode In listAddFrom
            Dim lcf As VeltaLiaLaborCodeFactorNode = GetLaborFactor(oFactorToAdd.LaborCode.Value)
            If lcf Is Nothing Then
                lcf = New VeltaLiaLaborCodeFactorNode(oFactorToAdd.LaborCode.Value, 0.0)
                Add(lcf)
            End If
            lcf.LaborFactor.Value += oFactorToAdd.LaborFactor.Value * dblMultiplyBy
        Next
    End Sub

    ''' <summary>
    ''' IsSubcontracted routes each entry to the own-labor or contractor rates; entries whose code
    ''' is not in laborCodes are skipped.
    ''' </summary>
    Public Sub GetTotalDollars(ByVal laborCodes As VeltaLiaLaborCodeList, _
    ByRef dblLaborCost As Double, ByRef dblLaborSellPrice As Double, _
    ByRef dblContractorCost As Double, ByRef dblContractorSellPrice As Double)
        ' Only the labor totals are reset; the contractor totals add onto whatever the caller
        ' passes in.
        dblLaborCost = 0.0
        dblLaborSellPrice = 0.0
        For Each laborFactor As VeltaLiaLaborCodeFactorNode In Me
            Dim laborCode As VeltaLiaLaborCode = laborCodes.FindByLaborCode(laborFactor.LaborCode.Value)
            If laborCode Is Nothing Then
                Continue For
            End If
            If Not laborCode.IsSubcontracted Then
                ' E.g. 4 hours at cost rate 30 and sell rate 45 add 120 and 180.
                dblLaborCost += laborFactor.LaborFactor.Value * laborCode.HourlyCostRate
                dblLaborSellPrice += laborFactor.LaborFactor.Value * laborCode.HourlySellRate
            Else
                dblContractorCost += laborFactor.LaborFactor.Value * laborCode.ContractorHourlyCostRate
                dblContractorSellPrice += laborFactor.LaborFactor.Value * laborCode.ContractorHourlySellRate
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces all entries with one zero factor per labor code, in the code list's order.
    ''' </summary>
    Public Sub InitializeFromLaborCodes(ByVal laborCodes As VeltaLiaLaborCodeList)
        Clear()
        For Each oLaborCode As VeltaLiaLaborCode In laborCodes
            Add(New VeltaLiaLaborCodeFactorNode(oLaborCode.LaborCode, 0.0))
        Next
    End Sub

    ''' <summary>
    ''' Each map row gives an index and a code; the value is read from the part row column "P_TASK"
    ''' plus that index (index 3 reads P_TASK3) and added to that code's entry.
    ''' </summary>
    Public Sub LoadFromSoccDataRow(ByVal drSoccPart As DataRow, _
    ByVal laborCodes As VeltaLiaLaborCodeList)
        Dim drSoccLaborCode As DataRow
        ' Starting from zeroed entries means a missing map table leaves every code at 0, and
        ' several map rows naming one code add up.
        InitializeFromLaborCodes(laborCodes)
        If VeltaLiaDsPartsDbInterface.SoccLaborCodeMapTable.DataTable Is Nothing Then
            Return
        End If
        For Each drSoccLaborCode In VeltaLiaDsPartsDbInterface.SoccLaborCodeMapTable.DataTable.Rows
            Dim intSoccLaborCodeIndex As Integer = SwDataRow.GetIntegerValue(drSoccLaborCode, "SoccLaborCodeIndex", 0, 0)
            Dim strSpecLaborCode As String = SwDataRow.GetStringValue(drSoccLaborCode, "LaborCode", "", "")
            Dim dblAddValue As Double = SwDataRow.GetDoubleValue(drSoccPart, "P_TASK" & intSoccLaborCodeIndex.ToString, 0.0, 0.0)

            Dim laborFactor As VeltaLiaLaborCodeFactorNode = Me.GetLaborFactor(strSpecLaborCode)
            ' Map rows naming a code not in laborCodes have no entry and are ignored.
            If laborFactor Is Nothing Then
                Continue For
            End If
            laborFactor.LaborFactor.Value += dblAddValue
        Next
    End Sub

End Class

End Namespace
