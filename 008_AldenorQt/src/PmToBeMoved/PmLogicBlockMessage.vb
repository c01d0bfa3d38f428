' Records messages about logic blocks, each with a severity, and collects them in a list. The
' list's helpers build each message and append it in call order, and WarningOrErrorAsWarning can
' later report any Error as a Warning.
Imports System.Collections.Generic

Namespace PmToBeMoved
''' <summary>
''' The fields are public and can be changed, so setting MessageType after construction changes what
''' WarningOrErrorAsWarning returns.
''' </summary>
Public Class PmLogicBlockMessage
    Public MessageType As Aldenor.Types.SwMessageType
    Public LogicBlock As PmLogicBlock
    ''' <summary>
    ''' The constructor always overwrites this empty default with strMessage, which may be Nothing.
    ''' </summary>
    Public Message As String = String.Empty

    Public Sub New(ByVal logicBlock As PmLogicBlock, ByVal strMessage As String, Optional ByVal intMessageType As Aldenor.Types.SwMessageType = Aldenor.Types.SwMessageType.Information)
        Me.LogicBlock = logicBlock
        Me.MessageType = intMessageType
        Me.Message = strMessage
    End Sub

    ''' <summary>
    ''' Downgrades Error to Warning and passes Information and Warning through. Any other value
    ''' matches no case and returns the enum's default value.
    ''' </summary>
    Public Function WarningOrErrorAsWarning() As Aldenor.Types.SwMessageType
        Select Case Me.MessageType
            Case Aldenor.Types.SwMessageType.Information
                Return Aldenor.Types.SwMessageType.Information

            Case Aldenor.Types.SwMessageType.Warning
                Return Aldenor.Types.SwMessageType.Warning

            Case Aldenor.Types.SwMessageType.Error
                Return Aldenor.Types.SwMessageType.Warning

        End Select
    End Function
End Class

''' <summary>
''' Inherits List, so order and duplicate entries follow List behaviour.
''' </summary>
Public Class PmLogicBlockMessageList
    Inherits List(Of PmLogicBlockMessage)

    ''' <summary>
    ''' AddWarning and AddError fix the type, while AddMessage defaults to Information.
    ''' </summary>
    Public Sub AddMessage(ByVal logicBlock As PmLogicBlock, ByVal strMessage As String, Optional ByVal intMessageType As Aldenor.Types.SwMessageType = Aldenor.Types.SwMessageType.Information)
        Me.Add(New PmLogicBlockMessage(logicBlock, strMessage, intMessageType))
    End Sub

    Public Sub AddWarning(ByVal logicBlock As PmLogicBlock, ByVal strMessage As String)
        Me.Add(New PmLogicBlockMessage(logicBlock, strMessage, Aldenor.Types.SwMessageType.Warning))
    End Sub

    ''' <summary>
    ''' An entry stored as Error is still reported as Warning by WarningOrErrorAsWarning.
    ''' </summary>
    Public Sub AddError(ByVal logicBlock As PmLogicBlock, ByVal strMessage As String)
        Me.Add(New PmLogicBlockMessage(logicBlock, strMessage, Aldenor.Types.SwMessageType.Error))
    End Sub
End Class
End Namespace
