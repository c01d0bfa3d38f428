' Converts a three-state enum to and from Boolean and text, where Default stands for whichever
' Boolean the caller picks.
Imports Aldenor.Types

Namespace Dx
    Public Class VeltaLiaDxTristateEnum
        Inherits VeltaLiaDxEnum(Of VeltaLiaTristateEnum)

        Public Function ValueBoolean(ByVal boolMapDefaultTo As Boolean) As Boolean
            Select Case Value
                Case VeltaLiaTristateEnum.[False]
                    ValueBoolean = False
                Case VeltaLiaTristateEnum.[True]
                    ValueBoolean = True
                Case VeltaLiaTristateEnum.[Default]
                    ' Default takes the caller's mapping, e.g. ValueBoolean(True) gives True for
                    ' Default.
                    ValueBoolean = boolMapDefaultTo
            End Select
        End Function

        Public Shared Function FromBoolean(ByVal boolValue As Boolean) As VeltaLiaTristateEnum
            If boolValue Then
                Return VeltaLiaTristateEnum.[True]
            Else
                Return VeltaLiaTristateEnum.[False]
            End If
        End Function

        Public Shared Function Parse(ByVal strValue As String) As VeltaLiaTristateEnum
            ' Upper-casing makes "default", "Default" and "DEFAULT" all give Default; other text
            ' goes to SwBoolean.Parse and yields True or False.
            strValue = strValue.ToUpper
            If strValue = "DEFAULT" Then
                Return VeltaLiaTristateEnum.[Default]
            Else
                Return FromBoolean(SwBoolean.Parse(strValue))
            End If
        End Function

    End Class
End Namespace
