' Tests the IPC service and response messages: the answer to an unknown command, error and success
' responses built and read back, data read as XML or as a parameter collection, and the handling
' of malformed response text and of markup characters in an error message.
Imports Aldenor.Qt.Ipc
Imports Xunit

Public Class IpcTests
  <Fact>
  Public Sub UnknownCommandGivesAnEmptySuccess()
    ' An unknown command gives back a success response with empty data rather than an error.
    Dim response As New VeltaLiaIpcResponseMessage(New VeltaLiaIpcService().CallIpc("NoSuchCommand", ""))
    Assert.False(response.HasError)
    Assert.Equal("Success", response.Status)
    Assert.Equal("", response.Data)
  End Sub

  <Fact>
  Public Sub ResponsesCarryErrorsXmlAndParameters()
    Dim errorResponse As New VeltaLiaIpcResponseMessage(VeltaLiaIpcResponseMessage.CreateErrorResponse("The item is no longer on the clipboard."))
    Assert.True(errorResponse.HasError)
    Assert.Equal("The item is no longer on the clipboard.", errorResponse.StatusMessage)

    Dim xmlResponse As New VeltaLiaIpcResponseMessage(VeltaLiaIpcResponseMessage.CreateSuccessResponse("<GraphNodes><GraphNode StencilMaster=""Folder"" /></GraphNodes>"))
    Assert.Equal("Folder", xmlResponse.GetDataAsXmlDocument.SelectSingleNode("GraphNodes/GraphNode/@StencilMaster").Value)

    ' The data "Name=Value;Name=Value" is read as a parameter collection, so a value may contain
    ' spaces.
    Dim projectResponse As New VeltaLiaIpcResponseMessage(VeltaLiaIpcResponseMessage.CreateSuccessResponse("ProjectName=Tower B;ProjectId=17"))
    Dim params As SwParameterCollection = projectResponse.GetDataAsParameterCollection
    Assert.Equal("Tower B", params.GetParameterString("ProjectName", ""))
    Assert.Equal("17", params.GetParameterString("ProjectId", ""))

    Dim broken As New VeltaLiaIpcResponseMessage
    ' Malformed XML makes LoadResponse return an error text, while HasError stays False because no
    ' response status was read.
    Assert.NotEqual("", broken.LoadResponse("<Response><Status>"))
    Assert.False(broken.HasError)
  End Sub

  <Fact>
  Public Sub ErrorMessageWithMarkupCharactersReachesTheCaller()
    ' The message contains "&" and "<…>", which must be escaped when the response is built and
    ' restored when it is read.
    Dim response As New VeltaLiaIpcResponseMessage(VeltaLiaIpcResponseMessage.CreateErrorResponse("Pumps & Fans <Level 2> could not be copied."))
    Assert.True(response.HasError)
    Assert.Equal("Pumps & Fans <Level 2> could not be copied.", response.StatusMessage)
  End Sub
End Class
