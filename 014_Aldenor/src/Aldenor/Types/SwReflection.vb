' Finds embedded manifest resources by a case-insensitive name suffix and returns them as streams
' or XML documents, derives a short assembly name, and creates instances through a parameterless
' constructor. The lookup without an assembly argument tries the executing, calling and entry
' assemblies in that order and stops at the first stream found. Resource lookup, XML loading and
' instance creation do not throw; a failure comes back as Nothing, or T's default, with a message
' in the ByRef error string.
Imports System.Xml

Namespace Aldenor.Types
  Public Class SwReflection
    Public Shared Function GetAssemblyName(assem As System.Reflection.Assembly) As String
      Dim strFull As String = assem.FullName
      ' InStr is 1-based, so for "MyLib, Culture=neutral" idx is 6 and Left returns "MyLib"; a
      ' name without a comma is returned whole.
      Dim idx As Integer = InStr(strFull, ",")
      If idx > 0 Then
        Return Left(strFull, idx - 1).Trim
      End If
      Return strFull
    End Function

    Public Shared Function GetAssemblyResourceAsStream(strResourceName As String, Optional ByRef strError As String = "") As Global.System.IO.Stream
      Dim s As Global.System.IO.Stream

      '  The resources in the Library.dll are not lower cased, however,
      '  the resources in the Designer.dll were lowercased.

      '  In order to make premade reports work, we must look at various assemblies.
      s = GetAssemblyResourceAsStream(System.Reflection.Assembly.GetExecutingAssembly, strResourceName, strError)
      If s IsNot Nothing Then Return s

      ' Each failed attempt overwrites strError, so when all three miss it holds the message from
      ' the last attempt.
      s = GetAssemblyResourceAsStream(System.Reflection.Assembly.GetCallingAssembly, strResourceName, strError)
      If s IsNot Nothing Then Return s

      s = GetAssemblyResourceAsStream(System.Reflection.Assembly.GetEntryAssembly, strResourceName, strError)
      If s IsNot Nothing Then Return s

      Return Nothing
    End Function

    Public Shared Function GetAssemblyResourceAsStream(assem As System.Reflection.Assembly, strResourceName As String, Optional ByRef strError As String = "") As Global.System.IO.Stream
      Try
        ' ResourceName: System.Drawing.Printing.printpreview.bmp
        Dim astrResources As String() = assem.GetManifestResourceNames() ' requires System.Reflection

        For Each strResource As String In assem.GetManifestResourceNames()
          ' Matches either the exact resource name or any name ending in "." plus the requested
          ' name, ignoring case, so "logo.bmp" finds "Aldenor.Reports.Logo.bmp"; the first match
          ' in manifest order wins.
          If strResource.ToLower.EndsWith("." & strResourceName.ToLower) OrElse
            strResource.ToLower = strResourceName.ToLower Then
            ' ResourceName: System.Drawing.Printing.printpreview.bmp
            Return assem.GetManifestResourceStream(strResource)
          End If
        Next
        strError = "Unable to locate '" & strResourceName & "'"
        Return Nothing
      Catch ex As Exception
        strError = ex.Message
        Return Nothing
      End Try
    End Function

    Public Shared Function GetAssemblyResourceAsXmlDocument(assem As System.Reflection.Assembly, strResourceName As String, ByRef strError As String) As XmlDocument
      Dim xmlAsm As XmlDocument
      Dim stm As Global.System.IO.Stream = GetAssemblyResourceAsStream(assem, strResourceName, strError)
      ' Any nonempty strError, including one passed in by the caller, is read as failure, so
      ' callers must pass an empty string.
      If strError <> "" Then Return Nothing
      xmlAsm = New XmlDocument
      Try
        xmlAsm.Load(stm)
      Catch ex As Exception
        strError = ex.Message
        xmlAsm = Nothing
      End Try
      stm.Close()
      Return xmlAsm
    End Function

    Public Shared Function GetInstance(Of T)(typeT As Type, ByRef strError As String) As T
      Try
        ' To bypass client bug we use constructor at runtime
        Dim ci As Reflection.ConstructorInfo = typeT.GetConstructor(Type.EmptyTypes)
        Dim oArgs(-1) As Object
        Dim instance As T = CType(ci.Invoke(Reflection.BindingFlags.CreateInstance,
                                          Nothing, oArgs,
                                          DirectCast(Nothing, System.Globalization.CultureInfo)),
                                T)
        Return instance
      Catch ex As Exception
        strError = ex.Message
        Return Nothing
      End Try
    End Function
  End Class
End Namespace
