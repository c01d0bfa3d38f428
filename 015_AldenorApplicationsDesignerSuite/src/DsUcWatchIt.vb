' Keeps a text log of how long each shape takes. StartTimer starts a new internal stopwatch and
' logs the clock time. UpdateTimer logs the milliseconds elapsed so far, and StopTimer logs the
' total. StartTimer must run before the other two calls, since the watch stays Nothing until then.
' The constructor does not create the list, so a caller must assign TimeList before any timer
' call.
Imports System.Diagnostics
Public Class DsUcWatchIt
    Inherits Stopwatch

    Private mvarStartTime As Long
    Private mvarStopTime As Long
    Private mvarWatch As Stopwatch
    Private mvarText As String
    Private mvarTimeList As List(Of String)

    Property StartTime() As Long
        Get
            StartTime = mvarStartTime
        End Get
        Set(ByVal value As Long)
            mvarStartTime = value
        End Set
    End Property
    Property StopTime() As Long
        Get
            StopTime = mvarStopTime
        End Get
        Set(ByVal value As Long)
            mvarStopTime = value
        End Set
    End Property
    Property Watch() As Stopwatch
        Get
            Watch = mvarWatch
        End Get
        Set(ByVal value As Stopwatch)
            mvarWatch = value
        End Set
    End Property
    Property Text() As String
        Get
            Text = mvarText
        End Get
        Set(ByVal value As String)
            mvarText = value
        End Set
    End Property
    Property TimeList() As List(Of String)
        Get
            TimeList = mvarTimeList
        End Get
        Set(ByVal value As List(Of String))
            mvarTimeList = value
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub StartTimer(ByVal strShapeName As String)

        ' StartNew replaces any earlier watch, so each shape's timing restarts from zero.
        mvarWatch = System.Diagnostics.Stopwatch.StartNew()
        Dim processTime As String = String.Format("{0} START TIME = {1}", _
                                                  strShapeName, _
                                                  FormatDateTime(Now, DateFormat.ShortTime))
        mvarTimeList.Add(processTime)

    End Sub

    Public Sub UpdateTimer(ByVal strShapeName As String, Optional ByVal ProcessName As String = Nothing)
        ' The watch keeps running, so this value is cumulative. For example, 1200 here and a later
        ' total of 3000 means 1800 ms passed between the two calls.
        Dim processTime As String = String.Format("{0} PROCESS ELAPSED TIME = {1}", _
                                                  strShapeName, _
                                                  mvarWatch.ElapsedMilliseconds)
        mvarTimeList.Add(processTime)
    End Sub

    Public Sub StopTimer(ByVal strShapeName As String)
        mvarWatch.Stop()
        ' Overwritten on every StopTimer, so it holds the total for the most recent shape only.
        mvarStopTime = mvarWatch.ElapsedMilliseconds
        Dim processTime As String = String.Format("{0} TOTAL TIME = {1} milliseconds", _
                                                  strShapeName, _
                                                  mvarStopTime)
        mvarTimeList.Add(processTime)
    End Sub


End Class
