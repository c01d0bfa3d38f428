' Keeps a set of named parameters as one string, with pairs separated by ";" and name and value by
' "=". The typed getters re-parse that string with SwParameterCollection on every call and keep no
' parsed state.
Imports Aldenor.Qt.Dx.Editors
Namespace Dx
    Public Class VeltaLiaDxParameters : Inherits VeltaLiaDxString
#Region " New Functions"
        Public Sub New()
            MyBase.New(String.Empty)
        End Sub
        Public Sub New(ByVal initValue As String)
            MyBase.new(initValue)
        End Sub
#End Region

        Public Overrides Function GetEditor(ByVal boolReadOnly As Boolean) As VeltaLiaDxEditor
            Return New VeltaLiaDxParametersEditor(Me, boolReadOnly)
        End Function

        Public Overrides Function IsEmptyValue() As Boolean
            Return (Value = String.Empty)
        End Function
        Public Overrides Function EmptyValue() As Aldenor.Qt.Dx.VeltaLiaDxBase
            Return New VeltaLiaDxParameters(String.Empty)
        End Function

        Public Function GetParameterString(ByVal strParameterName As String, Optional ByVal strDefaultValue As String = "") As String
            ' Missing names return the supplied default, as handled by SwParameterCollection.
            Dim plist As SwParameterCollection = SwParameterCollection.FromString(Me.Value, ";", "=")
            Return plist.GetParameterValue(strParameterName, strDefaultValue)
        End Function
        Public Function GetParameterBoolean(ByVal strParameterName As String, Optional ByVal boolDefaultValue As Boolean = False) As Boolean
            Dim plist As SwParameterCollection = SwParameterCollection.FromString(Me.Value, ";", "=")
            Return plist.GetParameterBoolean(strParameterName, boolDefaultValue)

        End Function
        Public Function GetParameterInteger(ByVal strParameterName As String, Optional ByVal intDefaultValue As Integer = 0) As Integer
            Dim plist As SwParameterCollection = SwParameterCollection.FromString(Me.Value, ";", "=")
            Return plist.GetParameterInteger(strParameterName, intDefaultValue)
        End Function
        Public Function GetParameterDouble(ByVal strParameterName As String, Optional ByVal dblDefaultValue As Integer = 0) As Double
            Dim plist As SwParameterCollection = SwParameterCollection.FromString(Me.Value, ";", "=")
            Return plist.GetParameterDouble(strParameterName, dblDefaultValue)
        End Function
        Public Function GetParameterDate(ByVal strParameterName As String) As Date
            Dim plist As SwParameterCollection = SwParameterCollection.FromString(Me.Value, ";", "=")
            Return plist.GetParameterDate(strParameterName)
        End Function

        ''' <summary>
        ''' Adds the name if it is absent, or replaces its value if it exists, then rebuilds the
        ''' whole string.
        ''' </summary>
        Public Sub SetParameterValue(ByVal strParameterName As String, ByVal strValue As String)
            Dim plist As SwParameterCollection = SwParameterCollection.FromString(Me.Value, ";", "=")
            If Not plist.ParameterExists(strParameterName) Then
                plist.Add(strParameterName, strValue)
            Else
                Dim p As SwParameter
                p = plist(strParameterName)
                p.ParameterValue = strValue
            End If
            ' Writing back through Value means a real change fires the change events and sets
            ' IsDirty, while an unchanged string does neither.
            Me.Value = plist.ToString(";")
        End Sub

    End Class
End Namespace
