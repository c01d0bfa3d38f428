''' <summary>
''' Scopes an XML edit on a part: it loads the XML when the session is created.
''' </summary>
Public Class SwFlexVisioXmlEditSession(Of T As ISwFlexVisioPartXmlOwner)
  Implements IDisposable
  Private Property Item As T
  Private Property WasLoadedBefore As Boolean

  Public Sub New(ByRef val As T)
    MyBase.New()
    Item = val
    WasLoadedBefore = Item.IsXmlLoaded
    If Not WasLoadedBefore Then Item.LoadXmlFromPart()
  End Sub

#Region "IDisposable Support"
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Only the session that did the load saves, so a nested session never writes back early.
    If Not WasLoadedBefore Then
      Item.SaveXmlToPart()
    End If
  End Sub
#End Region

End Class
