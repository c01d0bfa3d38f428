Namespace Aldenor.Types

    Public Class SwTimeSpan

        ''' <summary>
        ''' Hours, minutes and seconds: 1 h 2 min 3.4 s gives "1:02:03"; hours past 24 keep counting.
        ''' </summary>
        Public Shared Function FormatHms(ByVal ts As TimeSpan) As String
            Dim strSign As String = If(ts < TimeSpan.Zero, "-", "")
            ts = ts.Duration
            Return strSign & Math.Floor(ts.TotalHours).ToString & ":" & ts.Minutes.ToString("00") & ":" & ts.Seconds.ToString("00")
        End Function

    End Class

End Namespace
