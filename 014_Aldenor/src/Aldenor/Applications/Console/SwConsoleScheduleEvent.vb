' Holds one scheduled run of a console script: its file, a repeat interval, an optional weekday
' and the next run time. The string setters return False instead of throwing on bad input.
' SetRunAtNext reads the stored DayOfWeek and Frequency, so set those first.
Namespace Aldenor.Applications.Console
Public Class SwConsoleScheduleEvent
   Private mstrConsoleScriptFileName As String
   Private mdtRunAtNext As DateTime
   Private mtsFrequency As TimeSpan
   Private mvarDayOfWeekIsSet As Boolean
   Private mvarDayOfWeek As DayOfWeek

   Public Property ConsoleScriptFileName As String
      Get
         Return mstrConsoleScriptFileName
      End Get
      Set(ByVal value As String)
         mstrConsoleScriptFileName = value
      End Set
   End Property

   Public Property Frequency As TimeSpan
      Get
         Return mtsFrequency
      End Get
      Set(ByVal value As TimeSpan)
         mtsFrequency = value
      End Set
   End Property

   Public Function SetFrequency(ByVal strFrequency As String) As Boolean
      Try
         ' Accepts forms such as "01:30:00" or "1.00:00:00"; on a parse failure the previous
         ' Frequency stays unchanged.
         Dim tsFrequency As TimeSpan = TimeSpan.Parse(strFrequency)
         Me.Frequency = tsFrequency
         Return True
      Catch ex As Exception
         Return False
      End Try
   End Function

   Public Property DayOfWeek As DayOfWeek
      Get
         Return mvarDayOfWeek
      End Get
      Set(ByVal value As DayOfWeek)
         mvarDayOfWeek = value
         ' Once a weekday is assigned the flag is never cleared, so every later SetRunAtNext
         ' aligns to that weekday.
         mvarDayOfWeekIsSet = True
      End Set
   End Property

   Public Function SetDayOfWeek(ByVal strDayOfWeek As String) As Boolean
      Try
         ' Numeric text such as "9" parses to a value outside the enum, which the IsDefined check
         ' then rejects.
         Dim dowParsed As System.DayOfWeek = CType([Enum].Parse(GetType(System.DayOfWeek), strDayOfWeek), System.DayOfWeek)
         If Not [Enum].IsDefined(GetType(System.DayOfWeek), dowParsed) Then
            Return False
         End If
         Me.DayOfWeek = dowParsed
         Return True
      Catch ex As Exception
         Return False
      End Try
   End Function

   Public Property RunAtNext As DateTime
      Get
         Return mdtRunAtNext
      End Get
      Set(ByVal value As DateTime)
         mdtRunAtNext = value
      End Set
   End Property

   Public Function SetRunAtNext(ByVal strTime As String) As Boolean
      If IsDate(strTime) Then
         ' Example: at 10:30 with "08:00" and a one-hour Frequency, 08:00 steps to 09:00, 10:00,
         ' then 11:00. With a zero Frequency the time may stay in the past.
         mdtRunAtNext = Now.Date.Add(CDate(strTime).TimeOfDay)
         If mvarDayOfWeekIsSet Then
            Do While mdtRunAtNext.DayOfWeek <> Me.DayOfWeek
               mdtRunAtNext = mdtRunAtNext.AddDays(1)
            Loop
         End If
         ' The weekday loop runs first, so stepping by a Frequency that is not a whole number of
         ' weeks can move the time off that weekday.
         Do While mdtRunAtNext < Now AndAlso Me.Frequency > TimeSpan.Zero
            mdtRunAtNext = mdtRunAtNext.Add(Me.Frequency)
         Loop
         Return True
      Else
         Return False
      End If
   End Function
End Class
End Namespace
