' Describes a station to connect to: address, credentials, name, type code and timeout. It can be
' rebuilt from backtick-separated text, one record per string, and StationTypeString turns the
' type code into a short or long label.
Imports Aldenor.Types

Public Class StationAddressInfo
  Public Property Url() As String
  Public Property UserID() As String
  Public Property Password() As String
  Public Property StationName() As String
  Public Property StationType() As String
  Public Property Timeout() As Integer

  Public Function StationTypeString(ByVal boolVerbose As Boolean) As String
    If Not boolVerbose Then
      ' UCase makes the match case-insensitive, and every short label is five characters wide, so
      ' "[ES] " keeps a trailing space.
      Select Case UCase(StationType)
        Case "ES" : Return "[ES] "
        Case "UNC" : Return "[UNC]"
        Case Else : Return "[???]"
      End Select
    Else
      Select Case UCase(StationType)
        Case "ES" : Return "Enterprise Server"
        Case "UNC" : Return "UNC"
        Case Else : Return "Unknown"
      End Select
    End If
  End Function

  Public Shared Function FromString(ByVal strPackedValues As String) As StationAddressInfo
    Dim objNew As New StationAddressInfo()
    ' Fields come in this order: URL, user, password, name, type, timeout. Fewer than six pieces
    ' throws at the first missing index, and extra pieces are ignored.
    Dim astr() As String = strPackedValues.Split(CChar("`"))
    With objNew
      .Url = astr(0)
      .UserID = astr(1)
      .Password = astr(2)
      .StationName = astr(3)
      .StationType = astr(4)
      .Timeout = SwInteger.Parse(astr(5), 10000, "")
    End With
    Return objNew
  End Function

  Public Shared Function FromStringArray(ByVal strPackedValues() As String) As StationAddressInfo()
    ' An empty input array gives an upper bound of -1, so the result is also empty.
    Dim aobjNew(strPackedValues.Length - 1) As StationAddressInfo
    Dim i As Integer
    For i = 0 To strPackedValues.Length - 1
      aobjNew(i) = FromString(strPackedValues(i))
    Next i
    Return aobjNew
  End Function

  Public Overrides Function ToString() As String
    Return StationName & " (" & Url & ")  " & "[" & StationTypeString(True) & "]"
  End Function

End Class
