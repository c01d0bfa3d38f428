' Finds an embedded manifest resource by the end of its name and returns it as a stream. It
' searches the executing, calling and entry assemblies in turn and returns Nothing when none of
' them holds the resource.
Imports System.IO
Imports System.Reflection

Public Class SwStream

    ''' <summary>
    ''' GetCallingAssembly resolves to whoever called this overload. GetEntryAssembly can be
    ''' Nothing, and then the inner Try catches the failure and yields Nothing.
    ''' </summary>
    Public Shared Function LoadFromAssembly(strResourceName As String, Optional ByRef strError As String = "") As Stream

        ' First check the executing assembly
        Dim streamEmptyXml As Stream = LoadFromAssembly(Reflection.Assembly.GetExecutingAssembly(), strResourceName, strError)

        If streamEmptyXml IsNot Nothing Then
            Return streamEmptyXml
        End If

        ' Then check the calling assembly
        streamEmptyXml = LoadFromAssembly(Reflection.Assembly.GetCallingAssembly(), strResourceName, strError)

        If streamEmptyXml IsNot Nothing Then
            Return streamEmptyXml
        End If

        ' Then check the entry assembly
        streamEmptyXml = LoadFromAssembly(Reflection.Assembly.GetEntryAssembly(), strResourceName, strError)

        If streamEmptyXml IsNot Nothing Then
            Return streamEmptyXml
        End If

        Return Nothing

    End Function


    Public Shared Function LoadFromAssembly(assem As Assembly, strResourceName As String, Optional ByRef strError As String = "") As Stream

        Try

            ' This enumerates all available resources
            Dim varNames() As String = assem.GetManifestResourceNames

            ' NOTE: This approach hedges against the folder/namespace RootNamespace structure changing
            For Each strName As String In assem.GetManifestResourceNames
                ' Matching is a case-insensitive suffix after a dot, so Empty.xml finds
                ' Root.Data.Empty.xml. The first match in manifest order wins.
                If strName.ToLower.EndsWith("." + strResourceName.ToLower) Then
                    Return assem.GetManifestResourceStream(strName)
                End If
            Next

        Catch Ex As Exception
            strError = Ex.Message
            Return Nothing
        End Try

        Return Nothing

    End Function

End Class
