Imports Aldenor.Data

Namespace Compiler
Partial Class VeltaLiaFormCompilerNw8k
  Inherits System.Windows.Forms.Form


  ''' <summary>
  ''' Additional devices connected to a gateway that will be modeled as devices, then as an extension on the gateway 
  ''' </summary>
  ''' <remarks></remarks>
  Partial Public Class ConvertProjectGcm
    Public SignalSiteID As String = String.Empty
    Public SignalGatewayID As String = String.Empty

    Sub New(ByVal qtGcm As Node.Devices.Gcm.VeltaLiaGcmDeviceNode, intGcmNumber As Integer, strSignalSiteID As String, strSignalGatewayID As String)
      GcmDevice = qtGcm
      GcmNumber = intGcmNumber
      Me.SignalSiteID = strSignalSiteID
      Me.SignalGatewayID = strSignalGatewayID
    End Sub
  End Class
  ''' <summary>
  ''' Plain list with no duplicate or null check on add.
  ''' </summary>
  Public Class ConvertProjectGcmList
    Inherits List(Of ConvertProjectGcm)
  End Class
  Public Class ConvertProjectSignalDevice
    Public SignalDevice As Node.Devices.Signal.VeltaLiaSignalSystemNode

    Sub New(ByVal qtSignalSystem As Node.Devices.Signal.VeltaLiaSignalSystemNode)
      SignalDevice = qtSignalSystem
    End Sub
  End Class
  ''' <summary>
  ''' Conversion parameters.  
  ''' Controls some of the differences between the Construction and Military templates
  ''' </summary>
  Public Class ConvertProjectParameters
    ''' <summary>
    ''' Selects the template-dependent behaviour of the conversion.
    ''' </summary>
    Public Template As ConvertProjectTemplate
    Public PmWorkbookFileName As String = String.Empty
    ''' <summary>
    ''' The table lists and Uncs/Gcms start empty, never Nothing, so callers can loop over them
    ''' directly; Es and Signal stay Nothing until set.
    ''' </summary>
    Public ExtraScheduleTables As New ConvertProjectTableDefinitionList
    Public ExtraCalendarTables As New ConvertProjectTableDefinitionList
    Public ExtraSetpointTables As New ConvertProjectTableDefinitionList
    Private mvarIsSingleUncProject As Boolean
    Public Uncs As New ConvertProjectNiagaraDeviceList

    Public Es As ConvertProjectNiagaraDevice
    Public Gcms As New ConvertProjectGcmList
    Public Signal As ConvertProjectSignalDevice
    Public AsdDeviceExtensionTables As New ConvertProjectTableDefinitionList
  End Class
  ''' <summary>
  ''' One drawn link between two devices, with the arrow shape that represents it.
  ''' </summary>
  Private Class FlowchartLink
    Inherits Object
    ''' <summary>
    ''' Source of the flowchart link : device where the link is attached to a link connector
    ''' </summary>
    ''' <remarks></remarks>
    Public SourceDevice As Node.Devices.VeltaLiaDeviceNode
    ''' <summary>
    ''' Destination of the flowchart link : device pointed by the link arrow
    ''' </summary>
    ''' <remarks></remarks>
    Public DestDevice As Node.Devices.VeltaLiaDeviceNode
    Public Arrow As SwShapeDrawing.CompoundShape
  End Class
  Private Class FlowchartLinkList
    Inherits List(Of FlowchartLink)
    ''' <summary>
    ''' Matches by reference (Is), not by value, and direction matters: A to B does not find B to A.
    ''' Returns the first match in list order, or Nothing if none.
    ''' </summary>
    Public Function FindLink(ByVal devSource As Node.Devices.VeltaLiaDeviceNode, ByVal devDest As Node.Devices.VeltaLiaDeviceNode) As FlowchartLink
      For Each linkTest As FlowchartLink In Me
        If (linkTest.SourceDevice Is devSource AndAlso linkTest.DestDevice Is devDest) Then
          Return linkTest
        End If
      Next
      Return Nothing
    End Function
  End Class



End Class
End Namespace
