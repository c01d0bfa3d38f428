' Opens one edit session for each part passed in and disposes them in the same order. If the same
' part is passed twice, only the first session loads it and saves it.
Imports Aldenor.Types

Public Class SwFlexVisioXmlMultiEditSession(Of T As ISwFlexVisioPartXmlOwner)
  Implements IDisposable
  Private Property Sessions As List(Of SwFlexVisioXmlEditSession(Of T))

  Public Sub New(ParamArray arrVals() As T)
    MyBase.New()
    Sessions = New List(Of SwFlexVisioXmlEditSession(Of T))
    Sessions.AddRange(From val In arrVals Select New SwFlexVisioXmlEditSession(Of T)(val))
  End Sub

#Region "IDisposable Support"
  Public Sub Dispose() Implements IDisposable.Dispose
    For Each sess In Sessions
      sess.Dispose()
    Next
  End Sub
#End Region

End Class
