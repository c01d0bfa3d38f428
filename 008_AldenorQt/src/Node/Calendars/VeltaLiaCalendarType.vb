' Lists the calendar kinds as numbered enum values.
Namespace Node.Calendars

    Public Enum VeltaLiaCalendarType
        ''' <summary>
        ''' An unassigned variable of this enum defaults to zero, which is Unknown.
        ''' </summary>
        Unknown = 0
        Gcm = 1
        ''' <summary>
        ''' Implicitly 2.
        ''' </summary>
        Custom
    End Enum

End Namespace
