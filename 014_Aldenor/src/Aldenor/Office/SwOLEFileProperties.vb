' Reads and writes the OLE document properties of Office-style files through the DSOFile COM
' component. The constructor creates the COM object; if that throws, it tries once to register the
' DLL with regsvr32 and create it again, and a failure there sets a shared flag. Later instances
' then skip creation and only set ErrorCreating. Callers open a file with OpenFile, read summary
' or custom properties, optionally call SaveFile, then call CloseFile to release the COM object.
' OpenFile and SaveFile report errors as message strings, where an empty string means success, and
' the shared helpers wrap that open-use-close sequence in one call.
Imports System.Runtime.InteropServices
Imports Aldenor.IO
Imports Aldenor.Office

Namespace Aldenor.Office
<CLSCompliant(false)>
Public Class SwOleFileProperties

  ' Class for access to older file properties within Win32 OLE documents      

  Public OleDocument As DSOFile.OleDocumentPropertiesClass

  ''' <summary>
  ''' Shared by all instances: once true, each later constructor skips COM creation and marks itself
  ''' with ErrorCreating.
  ''' </summary>
  Public Shared Property UnableToRegisterDll As Boolean = False
  Private Shared Property TriedToRegisterDll As Boolean = False
  Public Property ErrorCreating As Boolean = False

  ''' <summary>
  ''' Any exception, including the one raised when OleDocument is Nothing, turns into a Nothing
  ''' result instead of propagating.
  ''' </summary>
  Public Function SummaryProperties() As DSOFile.SummaryProperties
    Try
      Return OleDocument.SummaryProperties
    Catch ex As Exception
      Return Nothing
    End Try

  End Function

  Public Sub New()

    Try
      If UnableToRegisterDll Then
        ErrorCreating = True
      Else
        OleDocument = New DSOFile.OleDocumentPropertiesClass
      End If
      Exit Sub
    Catch ex1 As Exception
      ' Try re-register the DLL
      Try
        Dim psi As New ProcessStartInfo
        psi.FileName = "regsvr32.exe"
        ' The /s switch keeps regsvr32 silent, and the "runas" verb asks Windows to run it
        ' elevated, which only takes effect because UseShellExecute is True.
        psi.Arguments = "/s """ & Aldenor.IO.SwFile.ApplicationPath(2) & "\System\DSOFile.dll"""
        psi.Verb = "runas"
        psi.UseShellExecute = True
        TriedToRegisterDll = True
        Using proc As Process = Process.Start(psi)
          ' The wait lasts at most five seconds, and the second creation attempt runs either way;
          ' an exception from either step sets both failure flags.
          proc.WaitForExit(5000)
        End Using
        OleDocument = New DSOFile.OleDocumentPropertiesClass
      Catch ex As Exception
        UnableToRegisterDll = True
        ErrorCreating = True
      End Try
    End Try

  End Sub

  ''' <summary>
  ''' The checks run in order, so a missing file is reported before a missing COM object. For
  ''' example, a nonexistent path returns the "File Not Found" message even when the DLL was never
  ''' registered.
  ''' </summary>
  Public Function OpenFile(ByVal strFileName As String, ByVal boolOpenReadOnly As Boolean) As String

    If Not SwFile.FileExists(strFileName) Then
      Return String.Format("Cannot access Ole Document Properties of {0}: File Not Found", strFileName)
    End If

    If OleDocument Is Nothing Then
      Return String.Format("Unable to access Ole Document Properties of {0}: DLL not registered", strFileName)
    End If

    Try
      OleDocument.Open(strFileName, boolOpenReadOnly, DSOFile.dsoFileOpenOptions.dsoOptionUseMBCStringsForNewSets)
      Return String.Empty
    Catch ex As Exception
      Return ex.Message
    End Try

  End Function

  ''' <summary>
  ''' After this call OleDocument is Nothing, so the instance cannot reopen a file; a later OpenFile
  ''' returns the "DLL not registered" message.
  ''' </summary>
  Public Sub CloseFile()

    If OleDocument Is Nothing Then
      Return
    End If

    Try
      OleDocument.Close(False)
      ' Releasing the reference frees the COM object now instead of waiting for garbage
      ' collection.
      Marshal.ReleaseComObject(OleDocument)
    Catch

    End Try
    OleDocument = Nothing

  End Sub

  ''' <summary>
  ''' Any failure, including calling this with no COM object, comes back as the exception message.
  ''' </summary>
  Public Function SaveFile() As String

    Try
      OleDocument.Save()
    Catch ex As Exception
      Return ex.Message
    End Try
    Return String.Empty

  End Function

  ReadOnly Property ApplicationName As String
    Get
      If SummaryProperties() IsNot Nothing Then
        Return SummaryProperties.ApplicationName
      Else
        Return String.Empty
      End If
    End Get
  End Property

  ''' <summary>
  ''' This is a linear, case-insensitive search in which entries of Type 0 are skipped and the first
  ''' match wins. For example, "project" finds a property named "Project".
  ''' </summary>
  Public Function GetCustomProperty(strPropertyName As String) As DSOFile.CustomProperty
    Try
      Dim i As Integer
      For i = 0 To OleDocument.CustomProperties.Count - 1
        Dim dsoProp As DSOFile.CustomProperty = OleDocument.CustomProperties(i)
        If dsoProp.Type <> 0 Then
          If strPropertyName.ToLower() = dsoProp.Name.ToLower Then
            Return dsoProp
          End If
        End If
      Next
      Return Nothing
    Catch
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' As the default property, ole("Name") reports whether a custom property with that name exists.
  ''' </summary>
  Default Public ReadOnly Property CustomPropertyExists(strPropertyName As String) As Boolean
    Get
      Dim dso As DSOFile.CustomProperty = GetCustomProperty(strPropertyName)
      Return dso IsNot Nothing
    End Get
  End Property

  Public Property CustomPropertyValueString(strPropertyName As String) As String
    Get
      Dim dso As DSOFile.CustomProperty = GetCustomProperty(strPropertyName)
      If dso Is Nothing Then
        Return String.Empty
      Else
        Return dso.Value
      End If
    End Get
    Set(value As String)

    End Set
  End Property

  ''' <summary>
  ''' The * in each pattern allows trailing characters, so an extension such as docm or xlsx matches
  ''' like doc or xls.
  ''' </summary>
  Public Shared Function CanHaveOleFileProperties(strFileName As String) As Boolean
    Dim strExt As String = SwFile.FileSpecFileExt(strFileName).ToLower
    Dim vars() As String = {"vsd*", "xls*", "doc*", "ppt*"}
    For Each strVar As String In vars
      If strExt Like strVar Then Return True
    Next
    Return False
  End Function

  ''' <summary>
  ''' Opens read-only. Every failure yields an empty string, so callers cannot tell a missing
  ''' property from a file that failed to open.
  ''' </summary>
  Public Shared Function GetCustomPropertyValueString(strFileName As String, strPropertyName As String) As String
    Try
      Dim ole As New SwOleFileProperties
      Dim result As String = ole.OpenFile(strFileName, True)

      If result = "" Then
        Dim val As String = ole.CustomPropertyValueString(strPropertyName)
        ole.CloseFile()
        ole = Nothing
        Return val
      End If
      ole = Nothing
      Return String.Empty
    Catch ex As Exception
      Return String.Empty
    End Try
  End Function

  ''' <summary>
  ''' Opens for writing and returns False if either opening or saving fails.
  ''' </summary>
  Public Shared Function SetCustomPropertyValue(strFileName As String, strPropertyName As String, strPropertyValue As String) As Boolean
    Dim ole As New SwOleFileProperties
    Dim result As String = ole.OpenFile(strFileName, False)

    If result <> "" Then
      Return False
    End If

    ole.CustomPropertyValueString(strPropertyName) = strPropertyValue
    result = ole.SaveFile()

    If result <> "" Then
      ole.CloseFile()
      Return False
    End If

    ole.CloseFile()
    ole = Nothing
    Return True

  End Function

  ' Note: Under testing does not always work....USE WITH CAUTION.
  Public Shared Function GetSummaryProperties(strFileName As String) As SwOleFileSummaryProperties
    ' When opening fails or summary data is unavailable, the result keeps its empty defaults, and
    ' Source is never filled here.
    Dim sp = New SwOleFileSummaryProperties
    Dim ole As New SwOleFileProperties
    Dim strResult As String = ole.OpenFile(strFileName, True)
    If strResult = "" Then

      Dim dso As DSOFile.SummaryProperties = ole.SummaryProperties()
      If dso IsNot Nothing Then
        sp.Title = dso.Title
        sp.Subject = dso.Subject
        sp.Category = dso.Category
        sp.Keywords = dso.Keywords
        sp.Comments = dso.Comments
        sp.Author = dso.Author
        sp.RevisionNumber = dso.RevisionNumber
      End If
      ole.CloseFile()
    End If
    ole = Nothing
    Return sp
  End Function
End Class

End Namespace
