' Stores the travel inputs for an estimate and derives costs from them. SaveToXml and LoadFromXml
' hand the whole object to SaveObjectToXml and LoadObjectFromXml, passing Nothing as the third
' argument. The round-trip cost adds the mileage cost to the per-round-trip tolls, parking and
' other costs.
Imports Aldenor.Enumeration
Imports Aldenor.Xml.SwXml

''' <summary>
''' VeltaLiaEstimateTravelExpenseModel defines the data model required to store travel expenses.
''' </summary>
''' <remarks></remarks>
Public Class VeltaLiaEstimateTravelExpenseModel

    Public DistancePerOneWayTrip As Decimal
    Public AverageTravelSpeed As Decimal
    Public TravelTimePerOnWayTrip As Decimal
    Public CostPerMile As Double
    Public TollsPerRoundTrip As Double
    Public ParkingPerRoundTrip As Double
    Public OtherCostsPerRoundTrip As Double
    Public NumberOfHotelStays As Integer
    Public CostOfHotelStay As Decimal
    Public OtherExpenseDescription As String = "Description"
    Public OtherExpenseValue As Decimal

    '=====================================================
    ' Public routines
    '=====================================================
    Public Sub SaveToXml(ByVal xmlExpensesTravel As System.Xml.XmlElement)
        SaveObjectToXml(xmlExpensesTravel, Me, Nothing)
    End Sub
    Public Sub LoadFromXml(ByVal xmlExpensesTravel As System.Xml.XmlElement)
        LoadObjectFromXml(xmlExpensesTravel, Me, Nothing)
    End Sub
    Public Function GetRoundTripCost() As Double
        Return GetRoundTripMilageCost() _
               + TollsPerRoundTrip _
               + ParkingPerRoundTrip _
               + OtherCostsPerRoundTrip
    End Function
    Public Function GetRoundTripMilageCost() As Double
        ' The one-way distance is doubled as a Decimal, then converted to Double so it can be
        ' multiplied by the Double CostPerMile; for example, 12.5 miles one way at 0.5 per mile
        ' gives 25 × 0.5 = 12.5.
        Return Convert.ToDouble(DistancePerOneWayTrip * 2) * CostPerMile
    End Function
    Public Function GetHotelCost() As Double
        ' Integer times Decimal yields a Decimal, which is widened to Double on return; for
        ' example, 3 stays at 120 gives 360.
        Return NumberOfHotelStays * CostOfHotelStay
    End Function


End Class
