' Gives the expression engine read access to three parallel point arrays by member name and index,
' and supplies the folder locations and the cached system catalog used by the Prometheus code.
' GetMember checks the index before reading any array and reports problems as error-typed
' variants. Expressions therefore see an error value rather than an exception. The path helpers
' build on one another: the Systems and Common folders both derive from the configured resource
' path, and SystemCatalog loads its catalog from the Systems folder.
Option Explicit On
Option Strict On

Imports Microsoft.Office.Interop.Word
Imports Aldenor.Data
Imports Aldenor.Data.Expressions
Imports Aldenor.Types
Imports System.Data.SqlClient
Imports Aldenor.IO
Imports Aldenor.Xml

Namespace Prometheus
    ''' <summary>
    ''' Exposes the point arrays to expressions by member name, with the index passed as the first
    ''' parameter. Any other member name falls through to the base class.
    ''' </summary>
    Friend Class SatelittePointsObject
        Inherits SwVariantObject

        ''' <summary>
        ''' The three arrays are read at the same index, so a point's name, description and type are
        ''' expected at matching positions; position 0 is never returned.
        ''' </summary>
        Public PointNames() As String
        Public PointDescriptions() As String
        Public PointTypes() As String

        Public Overrides Function GetMember( _
                ByVal strMemberName As String, _
                Optional ByVal params As SwVariantCollection = Nothing _
            ) As SwVariant

            Dim intIndex As Integer
            Dim str As String

            Select Case strMemberName
                Case "PointName"
                    ' The index must be the first parameter. With no parameter an
                    ' error value is returned rather than an exception.
                    If params.Count < 1 Then
                        Return New SwVariant(SwVariantType.swvt_error, "Index required for '" + strMemberName + "'")
                    End If

                    ' The parameter collection is indexed from 1 here, and its first entry is
                    ' converted to an integer with CastTo before the range test.
                    intIndex = params(1).CastTo(SwVariantType.swvt_int, "", -1, -1).ValInteger
                    ' Accepted indices run from 1 to Length - 1. With a five-element PointNames
                    ' array, indices 1 to 4 succeed, while 0 or 5 return an error variant naming
                    ' the index and the member.
                    If intIndex < 1 OrElse intIndex >= PointNames.Length Then
                        Return New SwVariant( _
                            SwVariantType.swvt_error, _
                            "Index " + intIndex.ToString() + " is out of range for '" + strMemberName + "'" _
                        )
                    End If

                    Return New SwVariant(PointNames(intIndex))

                Case "PointDescription"
                    If params.Count < 1 Then
                        Return New SwVariant(SwVariantType.swvt_error, "Index required for '" + strMemberName + "'")
                    End If

                    intIndex = params(1).CastTo(SwVariantType.swvt_int, "", -1, -1).ValInteger
                    ' PointDescription and PointType use the same bounds as PointName, measured
                    ' against the PointNames array.
                    If intIndex < 1 OrElse intIndex >= PointNames.Length Then
                        Return New SwVariant( _
                            SwVariantType.swvt_error, _
                            "Index " + intIndex.ToString() + " is out of range for '" + strMemberName + "'" _
                        )
                    End If

                    Return New SwVariant(PointDescriptions(intIndex))

                Case "PointType"
                    If params.Count < 1 Then
                        Return New SwVariant(SwVariantType.swvt_error, "Index required for '" + strMemberName + "'")
                    End If

                    intIndex = params(1).CastTo(SwVariantType.swvt_int, "", -1, -1).ValInteger
                    If intIndex < 1 OrElse intIndex >= PointNames.Length Then
                        Return New SwVariant( _
                            SwVariantType.swvt_error, _
                            "Index " + intIndex.ToString() + " is out of range for '" + strMemberName + "'" _
                        )
                    End If

                    Return New SwVariant(PointTypes(intIndex))

                Case Else
                    Return MyBase.GetMember(strMemberName, params)
            End Select

        End Function

    End Class

    Public Class VeltaLiaPrometheus

        '-----------------------------------------------------------------------'
        '   Path functions
        '-----------------------------------------------------------------------'
        Public Shared Function PrometheusResourcePath( _
                ByVal boolIncludeTrailingSlash As Boolean _
            ) As String
            ' The configured resource path from the current globals is the root of every other
            ' Prometheus path; the flag only decides whether the result ends in a slash.
            Return SwFile.FileSpecWithTrailingSlash( _
                VeltaLiaGlobals.Current.PrometheusResourcePath, _
                boolIncludeTrailingSlash _
            )
        End Function

        Public Shared Function PrometheusSystemsPath( _
                ByVal boolIncludeTrailingSlash As Boolean _
            ) As String
            ' The resource path is requested with its trailing slash so the subfolder name is
            ' appended as a separate path segment; PrometheusCommonPath does the same for Common.
            Return SwFile.FileSpecWithTrailingSlash( _
                PrometheusResourcePath(True) + "Systems", _
                boolIncludeTrailingSlash _
            )
        End Function

        Public Shared Function PrometheusCommonPath( _
                ByVal boolIncludeTrailingSlash As Boolean _
            ) As String
            Return SwFile.FileSpecWithTrailingSlash( _
                PrometheusResourcePath(True) + "Common", _
                boolIncludeTrailingSlash _
            )
        End Function

        '-----------------------------------------------------------------------'
        '   Managed File Names
        '-----------------------------------------------------------------------'
        Public Class ManagedFileNames
            ''' <summary>
            ''' This is a shared field, not a constant, so any code can reassign the name at run
            ''' time.
            ''' </summary>
            Public Shared DefinedSystemFileName As String = "System Definition.Prometheus"
        End Class

        '-----------------------------------------------------------------------'
        '   SystemCatalog
        '-----------------------------------------------------------------------'
        Private Shared mvarSystemCatalog As VeltaLiaPrometheusSystemCatalog
        Public Shared Function SystemCatalog( _
                Optional ByRef strError As String = "" _
            ) As VeltaLiaPrometheusSystemCatalog

            ' The catalog is loaded on each call until a load succeeds, then cached. Later calls return the cached
            ' instance and leave strError unchanged.
            If mvarSystemCatalog Is Nothing Then
                mvarSystemCatalog = New VeltaLiaPrometheusSystemCatalog()
                ' LoadCatalog signals success with an empty string and failure with error text,
                ' which is handed back through strError; the Systems folder is passed without a
                ' trailing slash.
                strError = mvarSystemCatalog.LoadCatalog(PrometheusSystemsPath(False))
                ' On failure the partly loaded instance is discarded and Nothing is returned, so
                ' callers must check strError or the result before use.
                If strError <> String.Empty Then mvarSystemCatalog = Nothing : Return Nothing
            End If

            Return mvarSystemCatalog
        End Function

    End Class
End Namespace
