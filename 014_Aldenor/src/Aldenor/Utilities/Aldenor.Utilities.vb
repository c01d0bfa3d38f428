Option Explicit On
Option Strict On

Imports Ionic.Zip
Imports System.Diagnostics
Imports Aldenor.Xml

Namespace Aldenor.Utilities
Public Class SwUtilities

    ''--------------------------------------------------------------------
    ''Routines for dealing with VB.NET Collections
    ''--------------------------------------------------------------------

    ''check to see wheter the entry exists
    Public Shared Function CollTagExists(ByRef coll As Collection, ByRef strTag As String) As Boolean
        ' A missing key or a Nothing collection both raise and are reported as False.
        Try
            Dim obj = coll(strTag)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''returns the entry if it exists
    Public Shared Function CollObj(ByRef coll As Collection, ByRef strTag As String) As Object
        If coll IsNot Nothing Then
            Try
                ' Contains is checked first so a missing key returns Nothing without raising; a
                ' stored Nothing looks the same as a missing key.
                If Not coll.Contains(strTag) Then Return Nothing
                Return coll(strTag)
            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Return Nothing
        End If
    End Function

    ''returns the entry as a string if it exists
    Public Shared Function CollStr(ByRef coll As Collection, ByRef strTag As String, Optional ByVal strIfNotFound As String = "") As String
        If coll IsNot Nothing Then
            Try
                ' A missing key, or a value CStr cannot convert, returns strIfNotFound.
                Return CStr(coll(strTag))
            Catch ex As Exception
                Return strIfNotFound
            End Try
        Else
            Return strIfNotFound
        End If
    End Function

    ''returns a collection of object given paramter array
    Public Shared Function CollOf(ParamArray vParams() As Object) As Collection
        Dim coll As New Collection()
        ' Items are added without keys, so they are reached by 1-based index only; no arguments
        ' gives an empty collection.
        For i As Integer = LBound(vParams) To UBound(vParams)
            coll.Add(vParams(i))
        Next
        Return coll
    End Function


    ''Takes a string or binary number represented as string and returns
    ''a boolean value indicating if the giben bit is set.
    Public Shared Function BitStringGetBit(ByVal strBitString As String,
                                           ByVal intBit As Integer) As Boolean

        Dim i As Integer = Len(strBitString)

        If intBit >= i Then Return False

        ' Bit 0 is the rightmost character: "0100" with intBit 2 reads position 4 - 2 = 2, which
        ' is "1".
        Dim strTemp As String = Mid(strBitString, i - intBit, 1)

        If strTemp = "1" Then Return True Else Return False
    End Function

    Public Shared Sub StopWatchDisplayElapsedTime(ByVal watch As Stopwatch)
        Global.System.Windows.Forms.MessageBox.Show("Total Elapsed Time: " & watch.Elapsed.TotalSeconds & " seconds")
        ' Reset also stops the watch, so it needs Start again; time the box stays open is not
        ' counted.
        watch.Reset()
    End Sub


End Class
End Namespace
