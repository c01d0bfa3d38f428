Imports System
Imports Aldenor.Qt.Data
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Base

Namespace Node.Screens
    ''' <summary>
    ''' VeltaLiaScreenList
    ''' List of Screen Nodes
    ''' Reflects the Dx-File SWSCR.DX
    ''' </summary>
    Public Class VeltaLiaScreenList
        Inherits List(Of VeltaLiaScreenNode)
        Implements IVeltaLiaNodeList

        ''' <summary>
        ''' FindBySignalMonitorFileName
        ''' Find a Screen Node in VeltaLiaScreenList
        ''' by case-insensitive FileName in SignalMonitorFileName
        ''' </summary>
        ''' <param name="strSignalMonitorFileName">SignalMonitorFileName to search for</param>
        ''' <returns>Screen Node or NULL</returns>

        Public Function FindBySignalMonitorFileName(ByVal strSignalMonitorFileName As String) As VeltaLiaScreenNode
            ' Convert strSignalMonitorFileName to UpperCase
            strSignalMonitorFileName = strSignalMonitorFileName.ToUpper

            ' Search in VeltaLiaScreenList
            For Each veltaLiaScreenNode As VeltaLiaScreenNode In Me
                ' Both sides are upper-cased with the current culture before comparing, so the
                ' match ignores case. The first matching node in list order is returned, so with
                ' duplicate file names the earlier entry wins. A Nothing argument throws at
                ' ToUpper before the loop runs.
                If veltaLiaScreenNode.SignalMonitorFileName.Value.ToUpper = strSignalMonitorFileName Then
                    ' Return found Screen Node
                    Return veltaLiaScreenNode
                End If
            Next

            ' Return nothing found
            Return Nothing

        End Function
        ''' <summary>
        ''' FindByScreenName
        ''' </summary>
        Public Function FindByScreenName(ByVal strScreenName As String) As VeltaLiaScreenNode
            ' Convert strScreenName to UpperCase
            strScreenName = strScreenName.ToUpper
            ' Search in VeltaLiaScreenList
            For Each veltaLiaScreenNode As VeltaLiaScreenNode In Me
                ' Same rule as the file name search: case is ignored, and the first match in list
                ' order wins. An empty list returns Nothing.
                If veltaLiaScreenNode.ScreenName.ToUpper = strScreenName Then
                    ' Return found Screen Node
                    Return veltaLiaScreenNode
                End If
            Next

            ' Return nothing found
            Return Nothing

        End Function


    End Class

    ''' <summary>
    ''' VeltaLiaDxScreenType
    ''' </summary>
    Public Class VeltaLiaDxScreenType
        Inherits VeltaLiaDxEnum(Of VeltaLiaScreenType)

    End Class

End Namespace
