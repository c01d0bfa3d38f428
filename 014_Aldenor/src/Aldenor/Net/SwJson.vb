' Converts between JSON text and typed objects with DataContractJsonSerializer, reporting failures
' through a ByRef strError instead of throwing. On error the deserializers return Nothing, which
' is the default of T, and the serializer returns an empty string.
Imports System.IO
Imports System.Text
Imports System.Runtime.Serialization.Json


Namespace Aldenor.Net
Public Class SwJson

    Public Shared Function DeserializeJson(Of T)(strJson As String, ByRef strError As String) As T
        ' The text is encoded as ASCII, so characters outside that range reach the serializer as
        ' "?"; DeserializeJsonUtf8 keeps them as UTF-8. The error message embeds the whole input
        ' JSON.
        Using objMemoryStream As New MemoryStream(Encoding.ASCII.GetBytes(strJson))
            Try
                Dim jsonSerializer As New DataContractJsonSerializer(GetType(T))
                Return jsonSerializer.ReadObject(objMemoryStream)

            Catch ex As Exception
                strError = "Error Deserializing:""" & strJson & """, " & ex.Message
                Return Nothing
            End Try
        End Using
    End Function

    Public Shared Function DeserializeJsonUtf8(Of T)(strJson As String, ByRef strError As String) As T
        Using objMemoryStream As New MemoryStream(Encoding.UTF8.GetBytes(strJson))
            Try
                Dim jsonSerializer As New DataContractJsonSerializer(GetType(T))
                Return jsonSerializer.ReadObject(objMemoryStream)

            Catch ex As Exception
                strError = ex.Message
                Return Nothing
            End Try
        End Using
    End Function

    Public Shared Function SerializeJson(Of T)(obj As T, ByRef strError As String) As String
        Try
            Dim serializer As New DataContractJsonSerializer(GetType(T))

            Using memoryStream As New MemoryStream()
                serializer.WriteObject(memoryStream, obj)
                ' Rewinds after writing so the StreamReader reads the serializer's UTF-8 output
                ' from the start instead of reading nothing.
                memoryStream.Position = 0

                Using readStream As New StreamReader(memoryStream)
                    Return readStream.ReadToEnd
                End Using 'Using readStream As New StreamReader(memoryStream)
            End Using 'Using memoryStream As New MemoryStream()

        Catch ex As Exception
            strError = ex.Message
            Return String.Empty
        End Try
    End Function

End Class
End Namespace
