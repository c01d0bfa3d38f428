' Keeps the catalog of labor codes with their hourly rates and flags, loaded from a data table or
' XML and saved to XML or a table; the factor list looks codes up here to choose which hours to
' sum and how to price them.
Imports Aldenor.Qt.Node.Base
Imports System.Data
Imports Aldenor.Types
Imports Aldenor.Data

Namespace Node.Parts

Public Class VeltaLiaLaborCodeList
    Inherits List(Of VeltaLiaLaborCode)

    ''' <summary>
    ''' Appends without clearing and skips rows whose LaborCode comes out empty.
    ''' </summary>
    Public Sub LoadFromDataTable(ByVal dt As DataTable)
        For Each dr As DataRow In dt.Rows
            Dim laborCode As New VeltaLiaLaborCode
            laborCode.LoadFromDataRow(dr)
            If Not laborCode.LaborCode = String.Empty Then
                Me.Add(laborCode)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes one LaborCode child element per code; LoadFromXml reads these children back.
    ''' </summary>
    Public Sub SaveToXml(ByVal xmlLaborCodes As System.Xml.XmlElement)
        For Each oLaborCode As VeltaLiaLaborCode In Me
            Dim xmlLaborCode As System.Xml.XmlElement = Xml.SwXml.CreateChildElementNode(xmlLaborCodes, "LaborCode")
            Xml.SwXml.SaveObjectToXml(xmlLaborCode, oLaborCode, Nothing)
        Next
    End Sub

    ''' <summary>
    ''' Unlike LoadFromDataTable, clears first and keeps codes even when LaborCode is empty.
    ''' </summary>
    Public Sub LoadFromXml(ByVal xmlLaborCodes As System.Xml.XmlElement)
        Me.Clear()
        For Each xmlLaborCode As System.Xml.XmlElement In xmlLaborCodes.SelectNodes("LaborCode")
            Dim oLaborCode As New VeltaLiaLaborCode
            Xml.SwXml.LoadObjectFromXml(xmlLaborCode, oLaborCode, Nothing)
            Me.Add(oLaborCode)
        Next
    End Sub

    ''' <summary>
    ''' Returns the first code with that name, or Nothing.
    ''' </summary>
    Public Function FindByLaborCode(ByVal strLaborCode As String) As VeltaLiaLaborCode
        For Each oLaborCode As VeltaLiaLaborCode In Me
            If oLaborCode.LaborCode = strLaborCode Then
                Return oLaborCode
            End If
        Next
        Return Nothing
    End Function

    Public Function ToDataTable() As DataTable
        Return SwList.ListToDataTable(Of VeltaLiaLaborCode)(Me)
    End Function

End Class

Public Class VeltaLiaLaborCode

    Public LaborCode As String = String.Empty
    Public Description As String = String.Empty
    Public HourlyCostRate As Double = 0.0
    Public HourlySellRate As Double = 0.0
    Public ContractorHourlyCostRate As Double = 0.0
    Public ContractorHourlySellRate As Double = 0.0
    ''' <summary>
    ''' True by default, so a code joins both material and point hour sums unless turned off.
    ''' </summary>
    Public IncludeMaterialHours As Boolean = True
    Public IncludePointHours As Boolean = True
    ''' <summary>
    ''' Selects the contractor rates instead of the hourly ones when the factor list prices hours.
    ''' </summary>
    Public IsSubcontracted As Boolean = False
    Public RequiresTravel As Boolean = False
    Public PercentOnSite As Double = 0.0
    Public HoursPerVisit As Double = 0.0

    Public Sub LoadFromDataRow(ByVal dr As DataRow)
        SwDataRow.LoadObjectFromDataRow(Me, dr)
    End Sub

End Class

End Namespace
