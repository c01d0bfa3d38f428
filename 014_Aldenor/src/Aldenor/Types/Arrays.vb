' Shared helpers for ArrayList, array and byte-array handling, grouped into three classes with no
' instance state, so each call depends only on its arguments. ArrayList helpers add without
' duplicates, convert to typed arrays, purge integers and join as text. Array helpers blank 2-D
' string arrays, find duplicates and copy slices. Byte helpers convert through ASCII, UTF-16 or
' Base64.
Imports System.Text

Namespace Aldenor.Types
Public Class SwArrayList
    ''' <summary>
    ''' Añade un elemento a un array sin duplicarlo
    ''' </summary>
    ''' <param name="v">Elemento a añadir</param>
    ''' <param name="intIndex">Índice del elemento en el array (donde se ha insertado o donde ya estaba antes)</param>
    ''' <returns>true si se ha insertado, false en caso contrario</returns>
    Public Shared Function AddUnique(ByVal alArrayList As ArrayList, ByVal v As Object, Optional ByRef intIndex As Integer = -1) As Boolean
        If alArrayList.Contains(v) Then
            ' The index is written only when the caller passes something other than -1; with the
            ' default it is never reported. For list {5,7} and intIndex=0, adding 7 sets
            ' intIndex=1 and returns False.
            If intIndex <> -1 Then
                intIndex = alArrayList.IndexOf(v)
            End If
            Return False
        Else
            alArrayList.Add(v)
            If intIndex <> -1 Then
                intIndex = alArrayList.Count - 1
            End If
            Return True
        End If
    End Function
    Public Shared Function ToArrayOfInteger(ByVal alArrayList As ArrayList) As Integer()
        Try
            ' If any element cannot be cast to Int32, ToArray throws, and any exception here
            ' yields Nothing rather than a partial array.
            Return alArrayList.ToArray(Type.GetType("System.Int32"))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Shared Function ToArrayOfString(ByVal alArrayList As ArrayList) As String()
        Try
            Return alArrayList.ToArray(Type.GetType("System.String"))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Shared Sub PurgeValue(ByVal alArrayList As ArrayList, ByVal intValue As Integer)
        Dim i As Integer
        ' Walking from the end means RemoveAt only shifts elements already visited, so no entry is
        ' skipped. CInt is applied to every element, so a non-numeric one throws.
        For i = alArrayList.Count - 1 To 0 Step -1
            If CInt(alArrayList(i)) = intValue Then alArrayList.RemoveAt(i)
        Next
    End Sub
    Public Shared Function ToString(ByVal alArrayList As ArrayList, Optional ByVal strSeparator As String = vbCrLf) As String
        Dim sb As New StringBuilder
        Dim boolIsNotFirst As Boolean

        ' Each element is cast to String, and the separator goes only between items. {"a","b"}
        ' with "," gives "a,b"; an empty list gives an empty string.
        For Each v As String In alArrayList
            If boolIsNotFirst Then
                sb.Append(strSeparator)
            End If
            sb.Append(v)
            boolIsNotFirst = True
        Next
        Return sb.ToString
    End Function

End Class
Public Class SwArray
    Public Shared Sub InitArray(ByVal strArray(,) As String)
        Dim i, j As Integer
        ' The bounds are read per dimension, so arrays with non-zero lower bounds are fully
        ' covered.
        For i = strArray.GetLowerBound(0) To strArray.GetUpperBound(0)
            For j = strArray.GetLowerBound(1) To strArray.GetUpperBound(1)
                strArray(i, j) = String.Empty
            Next
        Next
    End Sub
    Public Shared Function AnyDuplicateStrings(ByVal strArray() As String, ByVal boolIgnoreCase As Boolean, ByRef strFirstDuplicate As String) As Boolean
        Dim i, j As Integer
        ' Every pair is compared once, and the first i that has a later match is reported.
        For i = 0 To strArray.Length - 2
            For j = i + 1 To strArray.Length - 1
                If Not boolIgnoreCase Then
                    If strArray(i) = strArray(j) Then
                        strFirstDuplicate = strArray(i)
                        Return True
                    End If
                Else
                    If strArray(i).ToLower = strArray(j).ToLower Then
                        strFirstDuplicate = strArray(i)
                        Return True
                    End If
                End If
            Next
        Next
        strFirstDuplicate = String.Empty
        Return False
    End Function
    Public Shared Function SubArray(Of T)(ByVal arr() As T, ByVal intStart As Integer, ByVal intCount As Integer) As T()
        Dim i As Integer
        Dim oNuevo() As T
        ' The result always has intCount slots, even if the source runs out. With arr of length 5,
        ' start 3 and count 4, arr(3) and arr(4) fill slots 0 and 1, and slots 2 and 3 keep T's
        ' default.
        ReDim oNuevo(intCount - 1)
        For i = intStart To Math.Min(intStart + intCount - 1, arr.Length - 1)
            oNuevo(i - intStart) = arr(i)
        Next i
        Return oNuevo
    End Function
End Class
Public Class SwByteArray
    Public Shared Function FromString(str As String) As Byte()
        ' ASCIIEncoding replaces characters outside 0–127 with '?', so the conversion does not
        ' round-trip for such text.
        Dim encoding As New Text.ASCIIEncoding()
        Return encoding.GetBytes(str)
    End Function
    Public Shared Function ToString(bytes As Byte()) As String
        Dim encoding as Text.Encoding = System.Text.Encoding.ASCII
        Dim str as String = encoding.GetString(bytes, 0, bytes.Length)
        return str
    End Function
    ''' <summary>
    ''' http://www.codeproject.com/Questions/1056708/Converting-String-to-Byte-Interpretting-string-kn
    ''' </summary>
    Public Shared Function ToStringUnicode(bytes As Byte()) As String
        ' Encoding.Unicode reads the bytes as UTF-16 little-endian, two bytes per character.
        Dim encoding as Text.Encoding = System.Text.Encoding.Unicode
        Dim str as String = encoding.GetString(bytes, 0, bytes.Length)
        return str
    End Function
    ''' <summary>
    ''' ToBase64(bytes, Base64FormattingOptions.None)
    ''' </summary>
    Public Shared Function ToBase64(bytes As Byte(), options As System.Base64FormattingOptions) As String
        Return System.Convert.ToBase64String(bytes, options)
    End Function
    ''' <summary>
    ''' FromBase64(byteArray)
    ''' </summary>
    Public Shared Function FromBase64(strBase64 As String) As Byte()
        ' Input that is not valid Base64 makes Convert throw a FormatException, which is not
        ' caught here.
        Return System.Convert.FromBase64String(strBase64)
    End Function
End Class
End Namespace
