' Checks that PUSHMessage takes its four fields from the JSON keys type, userid, devtoken and
' data.
Imports EvdaVia
Imports Newtonsoft.Json.Linq
Imports Xunit

Public Class PushMessageTests
  <Fact>
  Public Sub FieldsComeFromTheirJsonNames()
    Dim msg As New PUSHMessage(JObject.Parse("{""type"":""alarm"",""userid"":""u17"",""devtoken"":""a1b2"",""data"":""Point AHU-1 high""}"))
    Assert.Equal("alarm", msg.MsgType)
    Assert.Equal("u17", msg.UserID)
    Assert.Equal("a1b2", msg.DeviceToken)
    Assert.Equal("Point AHU-1 high", msg.MsgData)
  End Sub

  <Fact>
  Public Sub MissingFieldIsNothingAndANonTextFieldIsEmpty()
    ' Here data is an object rather than text, so MsgData is expected to be empty, while the
    ' absent userid leaves UserID Nothing.
    Dim msg As New PUSHMessage(JObject.Parse("{""type"":""alarm"",""data"":{""point"":""AHU-1""}}"))
    Assert.Equal("alarm", msg.MsgType)
    Assert.Null(msg.UserID)
    Assert.Equal("", msg.MsgData)
  End Sub
End Class
