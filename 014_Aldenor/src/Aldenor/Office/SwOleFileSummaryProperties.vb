' Holds a document's summary fields as plain strings, which GetSummaryProperties fills from the
' COM summary data.
Namespace Aldenor.Office
<CLSCompliant(false)>
Public Class SwOleFileSummaryProperties

  Public Property Title As String
  Public Property Subject As String
  Public Property Category As String
  Public Property Keywords As String
  Public Property Comments As String
  Public Property Source As String
  Public Property Author As String
  Public Property RevisionNumber As String

  ''' <summary>
  ''' Every property starts empty rather than Nothing, so fields that are never filled can still be
  ''' used without null checks.
  ''' </summary>
  Public Sub New()
    Title = String.Empty
    Subject = String.Empty
    Category = String.Empty
    Keywords = String.Empty
    Comments = String.Empty
    Source = String.Empty
    Author = String.Empty
    RevisionNumber = String.Empty
  End Sub

End Class
End Namespace
