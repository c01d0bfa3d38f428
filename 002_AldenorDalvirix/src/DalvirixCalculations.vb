' Valve-sizing arithmetic: flow coefficients for water and steam, a steam pressure-drop rule, a
' smaller pipe-size suggestion, and conversions between entered or displayed units and the units
' the formulas use. CalculateKvCv dispatches on application mode and current region to one of
' three private formulas. The AM steam path first derives drop and outlet pressure through
' CalculateAmSteamPressureDrop. FindMinimumPipeSize turns lookup text into inches with ParseInches
' and back with ConvertDoubleToInches, and each display conversion inverts its input counterpart.
Imports Aldenor.Dalvirix.Data

Public Class DalvirixCalculations
    Private mvarValveSizerForm As frmValveSizer

    ''' <summary>
    ''' Returns True when either pressure is zero; otherwise checks the relative drop, e.g. inlet 10
    ''' and outlet 7 give 0.3 (True), outlet 5 gives 0.5 (False).
    ''' </summary>
    Public Shared Function CheckEuCriticalPressureRatio(ByVal dblInletPressure As Double, ByVal dblOutletPressure As Double) As Boolean
        If (dblInletPressure = 0) OrElse (dblOutletPressure = 0) Then
            Return True
        End If

        Return (dblInletPressure - dblOutletPressure) / dblInletPressure <= 0.4
    End Function

    ''' <summary>
    ''' Any mode other than Water or Steam falls through without a Return and yields 0. The second
    ''' argument is a pressure difference for water but is taken as the inlet pressure by both steam
    ''' formulas.
    ''' </summary>
    Public Shared Function CalculateKvCv(ByVal intApplicationMode As ValveApplicationMode, ByVal dblFlow As Double, ByVal dblDifferentialPressure As Double, ByVal dblOutletPressure As Double, ByVal intSelectedControl As ActuatorControl) As Double
        If intApplicationMode = ValveApplicationMode.Water Then
            Return CalculateAmEuWaterCvKv(dblFlow, dblDifferentialPressure)
        ElseIf intApplicationMode = ValveApplicationMode.Steam Then
            If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then
                Return CalculateAmSteamCv(dblFlow, dblDifferentialPressure, intSelectedControl)
            Else
                Return CalculateEuSteamKv(dblFlow, dblDifferentialPressure, dblOutletPressure)
            End If
        End If
    End Function

    Private Shared Function CalculateAmEuWaterCvKv(ByVal dblFlow As Double, ByVal dblDifferentialPressures As Double) As Double
        If dblFlow <= 0 OrElse dblDifferentialPressures <= 0 Then
            Return 0
        End If

        ' E.g. flow 20 with a differential pressure of 4 gives 20 / 2 = 10.
        Return dblFlow / Math.Sqrt(dblDifferentialPressures)
    End Function

    Private Shared Function CalculateAmSteamCv(ByVal dblFlow As Double, ByVal dblInletPressure As Double, ByVal intSelectedControl As ActuatorControl) As Double
        If dblFlow <= 0 OrElse dblInletPressure <= 0 Then
            Return 0
        End If

        Dim dblPressureDrop As Double = 0
        Dim dblOutletPressure As Double = 0

        CalculateAmSteamPressureDrop(dblInletPressure, dblPressureDrop, dblOutletPressure, intSelectedControl)

        ' E.g. modulating at inlet 10 with flow 300: drop 8, outlet 16.7, 3 × sqrt(133.6) ≈ 34.68,
        ' result ≈ 8.65.
        Return dblFlow / (3 * Math.Sqrt((dblPressureDrop * dblOutletPressure)))
    End Function

    ''' <summary>
    ''' Fills both ByRef outputs from the inlet pressure; control values other than OnOff,
    ''' Modulating and Unknown leave dblPressureDrop as the caller passed it.
    ''' </summary>
    Public Shared Sub CalculateAmSteamPressureDrop(ByVal dblInletPressure As Double, ByRef dblPressureDrop As Double, ByRef dblOutletPressure As Double, ByVal intSelectedControl As ActuatorControl)
        If intSelectedControl = ActuatorControl.OnOff Then
            dblPressureDrop = 0.1 * dblInletPressure
        Else
            Select Case intSelectedControl
                Case ActuatorControl.Modulating, ActuatorControl.Unknown
                    ' At or below 15 the drop is 80% of inlet (10 gives 8); above it, 42% of inlet
                    ' plus 14.7 (50 gives 0.42 × 64.7 ≈ 27.17).
                    If dblInletPressure <= 15 Then
                        dblPressureDrop = 0.8 * dblInletPressure
                    Else
                        dblPressureDrop = 0.42 * (dblInletPressure + 14.7)
                    End If
            End Select
        End If
        ' E.g. OnOff at inlet 10 gives drop 1 and outlet 10 + 14.7 − 1 = 23.7.
        dblOutletPressure = dblInletPressure + 14.7 - dblPressureDrop
    End Sub

    Private Shared Function CalculateEuSteamKv(ByVal dblFlow As Double, ByVal dblInletPressure As Double, ByVal dblOutletPressure As Double) As Double
        ' Both pressures are scaled by 100 before the checks: inlet 2 and outlet 1.5 become 200
        ' and 150, so flow 100 gives 420 / sqrt(150 × 50) ≈ 4.85.
        dblInletPressure *= 100
        dblOutletPressure *= 100

        If dblFlow <= 0 OrElse dblInletPressure <= 0 OrElse dblOutletPressure <= 0 Then
            Return 0
        End If

        ' An outlet at or above the inlet would leave a zero or negative square-root argument, so
        ' 0 is returned instead.
        If dblOutletPressure >= dblInletPressure Then
            Return 0
        End If

        Return (4.2 * dblFlow / Math.Sqrt(dblOutletPressure * (dblInletPressure - dblOutletPressure)))
    End Function

    ''' <summary>
    ''' EU always gets -1. For other regions the size value's display text is parsed to inches.
    ''' Sizes up to 6 are mapped back through the same lookup, e.g. 5" gives 2.5, looked up as
    ''' "2-1/2"", and 2" gives "1"".
    ''' </summary>
    Public Shared Function FindMinimumPipeSize(ByVal intPipeSizeValue As Integer, ByVal intRegion As DalvirixRegion) As Integer
        If intRegion = DalvirixRegion.EU Then
            Return -1
        End If

        Dim lutPipeSize As LookUpTable = LookUpTableDictionary.FindLookUpTable("ValveBodySize", intRegion)
        Dim luvPipeSize As LookUpValue = lutPipeSize.FindByValue(intPipeSizeValue)

        Dim strPipeSize As String = luvPipeSize.DefaultDisplayText
        Dim dblPipeSize As Double = ParseInches(strPipeSize)

        If dblPipeSize <= 6 Then
            If dblPipeSize <> 1.25 Then
                ' Half is rounded up to the next quarter inch, so 3/4" gives "1/2"".
                Dim dblMinPipeSize As Double = Math.Ceiling(dblPipeSize * 2) / 4
                Dim strMinPipeSize As String = ConvertDoubleToInches(dblMinPipeSize)
                Return lutPipeSize.GetValue(strMinPipeSize, intRegion)
            Else
                Return lutPipeSize.GetValue("3/4""", intRegion)
            End If
        End If

        ' Above 6 inches the result is not computed from inches; it is simply the lookup value
        ' minus 2.
        Return intPipeSizeValue - 2


    End Function

    ''' <summary>
    ''' Strips inch marks, splits on hyphens and sums whole and fractional parts, e.g. "1-1/2""
    ''' gives 1 + 0.5 = 1.5; an empty or non-numeric part makes CDbl throw.
    ''' </summary>
    Public Shared Function ParseInches(ByVal strValue As String) As Double
        strValue = strValue.Replace("""", "")
        Dim strLines() As String = strValue.Split(New Char() {"-"c})

        Dim dblInches As Double = 0
        For Each s As String In strLines
            If s.Contains("/") Then
                dblInches += CDbl(s.Split(New Char() {"/"c})(0).Trim()) / CDbl(s.Split(New Char() {"/"c})(1).Trim())
            Else
                dblInches += CDbl(s.Trim())
            End If
        Next

        Return dblInches
    End Function

    ''' <summary>
    ''' Builds text in the form ParseInches reads, e.g. 2.5 gives "2-1/2""; only quarter, half and
    ''' three-quarter remainders add fraction text.
    ''' </summary>
    Private Shared Function ConvertDoubleToInches(ByVal dblValue As Double) As String
        Dim strValue As String = String.Empty

        If dblValue >= 1 Then
            Dim intValue As Integer = CInt(Math.Truncate(dblValue))
            strValue = intValue.ToString()
            dblValue -= Math.Truncate(dblValue)
        End If

        If dblValue > 0 Then
            If strValue <> String.Empty Then
                strValue += "-"
            End If

            Select Case dblValue
                Case 0.25
                    strValue += "1/4"
                Case 0.5
                    strValue += "1/2"
                Case 0.75
                    strValue += "3/4"
            End Select

        End If

        strValue &= """"

        Return strValue
    End Function

    ''' <summary>
    ''' Only EU with kPa is scaled, e.g. 250 becomes 2.5; ConvertPressureForDisplay multiplies by
    ''' 100 under the same condition.
    ''' </summary>
    Public Shared Function ConvertPressureToBarIfEu(ByVal dblPressure As Double) As Double
        If DalvirixGlobals.Current.Region = DalvirixRegion.EU AndAlso DalvirixGlobals.Current.PressureUnits = DalvirixPressureUnit.kPa Then
            Return dblPressure / 100
        Else
            Return dblPressure
        End If
    End Function

    Public Shared Function ConvertPressureForDisplay(ByVal dblPressure As Double) As Double
        If DalvirixGlobals.Current.Region = DalvirixRegion.EU AndAlso DalvirixGlobals.Current.PressureUnits = DalvirixPressureUnit.kPa Then
            Return dblPressure * 100
        Else
            Return dblPressure
        End If
    End Function

    ''' <summary>
    ''' Only EU water in the ls flow unit is scaled, e.g. 2 becomes 7.2; ConvertFlowForDisplay
    ''' divides by 3.6 under the same condition.
    ''' </summary>
    Public Shared Function ConvertFlow(ByVal dblFlow As Double, ByVal intApplication As ValveApplicationMode) As Double
        If DalvirixGlobals.Current.Region = DalvirixRegion.EU AndAlso intApplication = ValveApplicationMode.Water AndAlso DalvirixGlobals.Current.FlowUnits = DalvirixFlowUnit.ls Then
            Return 3.6 * dblFlow
        Else
            Return dblFlow
        End If
    End Function

    Public Shared Function ConvertFlowForDisplay(ByVal dblFlow As Double, ByVal intApplication As ValveApplicationMode) As Double
        If DalvirixGlobals.Current.Region = DalvirixRegion.EU AndAlso intApplication = ValveApplicationMode.Water AndAlso DalvirixGlobals.Current.FlowUnits = DalvirixFlowUnit.ls Then
            Return dblFlow / 3.6
        Else
            Return dblFlow
        End If
    End Function

End Class
