' Represents a point reference made of an optional controller number, a point type and a point
' number, and converts it to and from text such as C2:AI15 or AI15. FromString matches with a
' case-insensitive regular expression that RegexPattern builds once. ToString writes the same
' layout back, leaving out the controller part when ControllerNumber is zero or less.
Option Explicit On

Imports System.Text.RegularExpressions

Namespace Prometheus
  Public Class PointNameGeneratedBase
    Private mvarPointType As String 'local copy
    Private mvarPointNumber As Integer 'local copy
    Private mvarControllerNumber As Integer  'local copy

    Public Overridable Property PointType() As String
      Get
        Return mvarPointType
      End Get
      Set(ByVal Value As String)
        mvarPointType = Value
      End Set
    End Property

    Public Overridable Property PointNumber() As Integer
      Get
        Return mvarPointNumber
      End Get
      Set(ByVal Value As Integer)
        mvarPointNumber = Value
      End Set
    End Property

    Public Overridable Property ControllerNumber() As Integer
      Get
        Return mvarControllerNumber
      End Get
      Set(ByVal Value As Integer)
        mvarControllerNumber = Value
      End Set
    End Property


  End Class
  Public Class PointName
    Inherits PointNameGeneratedBase
    ''' <summary>
    ''' Cache for the pattern text; stays empty until RegexPattern first runs, then is reused by
    ''' every later call.
    ''' </summary>
    Private Shared strPattern As String = String.Empty

    Public Sub New()
      MyBase.New()
    End Sub
    ''' <summary>
    ''' Leaves ControllerNumber at 0, which ToString treats as having no controller prefix.
    ''' </summary>
    Public Sub New(ByVal strPointType As String, ByVal intPointNumber As Integer)
      PointType = strPointType
      PointNumber = intPointNumber
    End Sub
    Public Sub New(ByVal intControllerNumber As Integer, ByVal strPointType As String, ByVal intPointNumber As Integer)
      ControllerNumber = intControllerNumber
      PointType = strPointType
      PointNumber = intPointNumber
    End Sub
    ''' <summary>
    ''' Compares only type and number and ignores ControllerNumber, so C1:AI3 and C2:AI3 count as
    ''' equal; a Nothing argument throws.
    ''' </summary>
    Public Function EqualsTypeAndNumber(ByVal pt As PointName) As Boolean
      If pt.PointNumber <> PointNumber OrElse pt.PointType <> PointType Then
        Return False
      End If
      Return True
    End Function
    Public Function Clone() As PointName
      Dim ptNew As New PointName
      With ptNew
        .ControllerNumber = ControllerNumber
        .PointType = PointType
        .PointNumber = PointNumber
      End With
      Return ptNew
    End Function
    Private Shared Function RegexPattern() As String
      If strPattern <> String.Empty Then Return strPattern
      Dim strRegexControllerNumber As String = "(C(?<ControllerNumber>\d+):)"
      Dim strRegexPointType As String = "(?<PointType>UI|AI|DI|UO|AO|DO|SLink)"
      Dim strRegexPointNumber As String = "(?<PointNumber>\d+)"
      ' Anchored at both ends, with the controller prefix and the point number optional and the
      ' type required; e.g. "C2:AI15", "AI15" and "AI" match, "AI15x" does not.
      strPattern = "^" & strRegexControllerNumber & "?" & strRegexPointType & strRegexPointNumber & "?$"
      Return strPattern
    End Function
    ''' <summary>
    ''' Trims the input and returns Nothing when it does not match. The type is uppercased, so "
    ''' c2:slink4 " gives controller 2, type "SLINK", number 4.
    ''' </summary>
    Public Shared Function FromString(ByVal strRule As String) As PointName
      Dim m As Match
      m = Regex.Match(strRule.Trim(), RegexPattern(), RegexOptions.IgnoreCase)
      If m.Success Then
        Return New PointName(Aldenor.Types.SwInteger.Parse(m.Groups("ControllerNumber").Value),
                                      m.Groups("PointType").Value.ToUpper,
                                      Aldenor.Types.SwInteger.Parse(m.Groups("PointNumber").Value))
      Else
        Return Nothing
      End If
    End Function
    Public Overloads Function ToString() As String
      Dim strResult As String = String.Empty
      If ControllerNumber > 0 Then
        Return "C" & ControllerNumber.ToString & ":" _
          & PointType _
          & PointNumber.ToString
      Else
        Return PointType & PointNumber.ToString
      End If
    End Function
  End Class
End Namespace
