' Updates a progress bar, tolerating Nothing and keeping values inside the bar's range. Each call
' pumps the message loop so the UI repaints during long work.
Namespace Aldenor.Windows.Forms
Public Class SwProgressBar
  Public Shared Sub Reset(pb As ProgressBar, intMaxValue As Integer)
    If pb IsNot Nothing Then
      pb.Value = 0
      pb.Maximum = Math.Max(intMaxValue, 0)
    End If
    Application.DoEvents()
  End Sub

  Public Shared Sub IncrementValue(pb As ProgressBar, Optional intIncrement As Integer = 1)
    If pb Is Nothing Then
    ElseIf pb.Value + intIncrement > pb.Maximum Then
      pb.Value = pb.Maximum
    ElseIf pb.Value + intIncrement < pb.Minimum Then
      pb.Value = pb.Minimum
    Else
      pb.Value += intIncrement
    End If
    Application.DoEvents()
  End Sub

  Public Shared Sub SetValue(pb As ProgressBar, intValue As Integer)
    If pb Is Nothing Then
    ElseIf intValue <= pb.Maximum AndAlso intValue >= pb.Minimum Then
      pb.Value = intValue
    End If
    Application.DoEvents()
  End Sub
End Class
End Namespace
