' Manages the VBA project inside Visio, Excel and Word documents through the VBE interop: its
' references, its components, and the text of its code modules. Each host overload only fetches
' the document's VBProject and hands it to the VBProject overload, which does the real work.
' Loading and updating always remove first: a same-named component is removed before a .bas, .cls
' or .frm file is imported from the template folder, and a reference matching the DLL is removed
' before the DLL is added. Failures come back as a message string, a Boolean, or the ByRef
' strError, and many exceptions are swallowed. When one strError is shared by chained calls, it
' must start empty, because any non-empty value is read as failure.
Imports Microsoft
Imports Microsoft.Office.Interop
Imports Aldenor.IO
Imports Aldenor.Types

Namespace Aldenor.Office
    ''' <summary>
    ''' The class keeps no state, since every member is Shared and acts only on the project or
    ''' document passed in, so calls can be made in any order.
    ''' </summary>
    Public Class SwVbe

#Region "External References"

        ''' <summary>
        ''' An exception while reading VBProject, or escaping the inner overload, returns
        ''' String.Empty, which is the same value returned on success.
        ''' </summary>
        Public Shared Function RemoveReference(ByVal visDoc As Visio.Document, ByVal strDllName As String) As String
            Try
                Dim vbProj As Vbe.Interop.VBProject = visDoc.VBProject
                Return RemoveReference(vbProj, strDllName)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        ''' <summary>
        ''' Unlike the Visio and Word overloads, this discards the inner result, so a failed removal
        ''' is not reported to the caller.
        ''' </summary>
        Public Shared Sub RemoveReference(ByVal xlBook As Excel.Workbook, ByVal strDllName As String)
            Try
                Dim vbProj As Vbe.Interop.VBProject = xlBook.VBProject
                RemoveReference(vbProj, strDllName)
            Catch ex As Exception
            End Try
        End Sub

        Public Shared Function RemoveReference(ByVal wordDoc As Microsoft.Office.Interop.Word.Document, ByVal strDllName As String) As String
            Try
                Dim vbProj As Vbe.Interop.VBProject = wordDoc.VBProject
                Return RemoveReference(vbProj, strDllName)
            Catch ex As Exception
                Return String.Empty
            End Try
        End Function

        ' Removes all references from the project which are broken, which happens
        ' when the reference was made to a project which no longer exists, e.g.
        ' every reference made to File_2.xls will be broken once it is renamed or
        ' deleted.
        Public Shared Sub RemoveBrokenReferences(ByVal vbProj As Vbe.Interop.VBProject)
            ' We Dim a list for the broken references.
            Dim brokenRefList As New List(Of Microsoft.Vbe.Interop.Reference)
            ' Cycle through all the references and add the broken ones to the list.
            For Each reference As Microsoft.Vbe.Interop.Reference In vbProj.References
                ' Broken references are only collected here, because removing them while
                ' enumerating vbProj.References would change the collection under the For Each.
                If reference.IsBroken Then
                    brokenRefList.Add(reference)
                End If
            Next reference
            ' Now we can cycle through the list and remove these references.
            For Each r As Microsoft.Vbe.Interop.Reference In brokenRefList
                Try
                    ' We need to enclose this in the Try block as the reference
                    ' may have already been removed due to us having removed another
                    ' reference.
                    vbProj.References.Remove(r)
                Catch ex As Exception
                End Try
            Next r
        End Sub

        ' Removes any reference to a file with the same name (regardless of path),
        ' so that a dll already added to the project is removed.
        Public Shared Function RemoveReference(ByVal vbProj As Vbe.Interop.VBProject, ByVal strDllName As String) As String
            ' Broken references are cleared first, because reading FullPath on a broken reference
            ' may fail; any left over are skipped by the IsBroken test below.
            RemoveBrokenReferences(vbProj)
            ' The loop runs backwards over the 1-based collection, so removing item i leaves the
            ' unvisited items 1 to i-1 at their indexes.
            For i As Integer = vbProj.References.Count To 1 Step -1
                Dim ref As Microsoft.Vbe.Interop.Reference = vbProj.References.Item(i)
                Dim strBaseRefFileName As String
                Dim strBaseDllFileName, strRefName, strFileNameNoExt As String

                ' check for broken ref
                If ref.IsBroken Then
                    Continue For
                End If

                ' If reading FullPath or Name, or the file-name helpers, throws for one reference,
                ' the outer Catch skips just that reference and the loop goes on.
                Try
                    strBaseRefFileName = String.Empty
                    ' Everything is lower-cased before comparing, so the match ignores case; the
                    ' existing comment says the path is also ignored.
                    strBaseRefFileName = SwFile.FileSpecFileName(ref.FullPath.ToLower)
                    strBaseDllFileName = SwFile.FileSpecFileName(strDllName.ToLower)
                    strRefName = ref.Name.ToLower
                    strFileNameNoExt = SwFile.FileSpecWithoutExt(strBaseDllFileName)
                    ' There are three ways to match: the reference's file name equals the DLL's
                    ' file name, the reference's Name equals the DLL name without its extension,
                    ' or the reference's file name equals the short form built by Fat32FileName.
                    If strBaseRefFileName = strBaseDllFileName OrElse strRefName = strFileNameNoExt OrElse strBaseRefFileName = Fat32FileName(strBaseDllFileName) Then
                        Try
                            vbProj.References.Remove(ref)
                        Catch ex As Exception
                            ' The first reference that cannot be removed ends the method with this
                            ' message, so later references are not checked.
                            Return "Unable to Remove Reference to '" & SwFile.FileSpecFileName(strDllName) & "': " & ex.Message
                        End Try
                    End If
                Catch ex As Exception
                End Try
            Next
            Return String.Empty
        End Function

        ''' <summary>
        ''' Builds an 8.3-style short name to compare against references that were recorded under
        ''' their short path.
        ''' </summary>
        Private Shared Function Fat32FileName(ByVal strFileName As String) As String
            Dim strRoot As String = SwFile.FileSpecWithoutExt(strFileName)
            ' Only a root longer than eight characters is shortened, to StrLeft(root, 6) then
            ' "~1." then the extension; a root of eight or fewer characters returns the input
            ' unchanged. This always assumes the "~1" suffix, so a short name ending "~2" will not
            ' match.
            If strRoot.Length > 8 Then
                Return SwString.StrLeft(strRoot, 6) & "~1." & SwFile.FileSpecFileExt(strFileName)
            End If
            Return strFileName
        End Function

        Public Shared Function UpdateReference(ByVal visDoc As Visio.Document, ByVal strDllName As String) As String
            Try
                ' The removal result is discarded, so AddFromFile is attempted even if an old
                ' reference could not be removed; only the add's own exception produces a message.
                RemoveReference(visDoc, strDllName)
                Dim vbProj As Vbe.Interop.VBProject = visDoc.VBProject
                ' AddFromFile takes the DLL path as given, so strDllName must be a path the host
                ' can resolve, not just a file name.
                vbProj.References.AddFromFile(strDllName)
            Catch ex As Exception
                Return "Unable to Update Reference to '" & SwFile.FileSpecFileName(strDllName) & "': " & ex.Message
            End Try
            Return String.Empty
        End Function

        Public Shared Function UpdateReference(ByVal wordDoc As Microsoft.Office.Interop.Word.Document, ByVal strDllName As String) As String
            Try
                RemoveReference(wordDoc, strDllName)
                Dim vbProj As Vbe.Interop.VBProject = wordDoc.VBProject
                vbProj.References.AddFromFile(strDllName)
            Catch ex As Exception
                Return "Unable to Update Reference to '" & SwFile.FileSpecFileName(strDllName) & "': " & ex.Message
            End Try
            Return String.Empty
        End Function

#End Region

#Region "Remove Modules"

        ''' <summary>
        ''' The inner RemoveModule reports failure only through strError, so a non-empty strError
        ''' after the call is the failure signal here.
        ''' </summary>
        Public Shared Function RemoveModule(ByVal visDoc As Visio.Document, ByVal strModuleName As String) As String
            Try
                Dim vbProj As Vbe.Interop.VBProject = visDoc.VBProject
                Dim strError As String = String.Empty
                RemoveModule(vbProj, strModuleName, strError)
                If strError <> String.Empty Then
                    Return "Unable to Remove Module '" & SwFile.FileSpecFileName(strModuleName) & "': " & strError
                End If
            Catch ex As Exception
                Return "Unable to Remove Module '" & SwFile.FileSpecFileName(strModuleName) & "': " & ex.Message
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' All failures are swallowed, and strError is not passed, so the caller cannot tell
        ''' whether the component was removed.
        ''' </summary>
        Public Shared Sub RemoveModule(ByVal xlBook As Excel.Workbook, ByVal strModuleName As String)
            Try
                Dim vbProj As Vbe.Interop.VBProject = xlBook.VBProject
                RemoveModule(vbProj, strModuleName)
            Catch ex As Exception
            End Try
        End Sub

        Public Shared Function RemoveModule(ByVal wordDoc As Microsoft.Office.Interop.Word.Document, ByVal strModuleName As String) As String
            Try
                Dim vbProj As Vbe.Interop.VBProject = wordDoc.VBProject
                Dim strError As String = String.Empty
                RemoveModule(vbProj, strModuleName, strError)
                If strError <> String.Empty Then
                    Return "Unable to Remove Module '" & SwFile.FileSpecFileName(strModuleName) & "': " & strError
                End If
            Catch ex As Exception
                Return "Unable to Remove Module '" & SwFile.FileSpecFileName(strModuleName) & "': " & ex.Message
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' A name that matches no component is not an error: GetModule returns Nothing, nothing is
        ''' removed, and strError is left untouched. strError is written only when an exception
        ''' occurs.
        ''' </summary>
        Public Shared Sub RemoveModule(ByVal vbProj As Vbe.Interop.VBProject, ByVal strModuleName As String, Optional ByRef strError As String = "")
            Try
                Dim vbComp As Vbe.Interop.VBComponent
                vbComp = GetModule(vbProj, strModuleName)
                If Not vbComp Is Nothing Then
                    vbProj.VBComponents.Remove(vbComp)
                End If
            Catch ex As Exception
                strError = ex.Message
            End Try
        End Sub

#End Region

#Region "Load Modules"

        ''' <summary>
        ''' The same strError is passed through, so the caller sees either the inner error or the
        ''' exception from reading VBProject.
        ''' </summary>
        Public Shared Function LoadModule(ByVal visDoc As Visio.Document, ByVal strModuleName As String, ByVal strTemplatePath As String, Optional ByRef strError As String = "") As Boolean
            Try
                Dim vbProj As Vbe.Interop.VBProject = visDoc.VBProject
                Return LoadModule(vbProj, strModuleName, strTemplatePath, strError)
            Catch ex As Exception
                strError = ex.Message
                Return False
            End Try
        End Function

        Public Shared Function LoadModule(ByVal xlBook As Excel.Workbook, ByVal strModuleName As String, ByVal strTemplatePath As String) As Boolean
            Try
                Dim vbProj As Vbe.Interop.VBProject = xlBook.VBProject
                Return LoadModule(vbProj, strModuleName, strTemplatePath)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function LoadModule(ByVal wordDoc As Microsoft.Office.Interop.Word.Document, ByVal strModuleName As String, ByVal strTemplatePath As String) As Boolean
            Try
                Dim vbProj As Vbe.Interop.VBProject = wordDoc.VBProject
                Return LoadModule(vbProj, strModuleName, strTemplatePath)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Files are looked up as strTemplatePath\strModuleName.bas, with no check that the file
        ''' exists. For example, path "C:\T" and name "Utils" import "C:\T\Utils.bas".
        ''' </summary>
        Public Shared Function LoadModule(ByVal vbProj As Vbe.Interop.VBProject, ByVal strModuleName As String, ByVal strTemplatePath As String, Optional ByRef strError As String = "") As Boolean
            Dim strModule As String = strTemplatePath & "\" & strModuleName & ".bas"
            Try
                ' Removing the existing component first means the import replaces it rather than
                ' sitting alongside a same-named component.
                RemoveModule(vbProj, strModuleName, strError)
                ' This test also fails if the caller passed a non-empty strError, even when the
                ' removal succeeded, so strError must be empty on entry.
                If strError <> String.Empty Then
                    Return False
                End If
                ' Import names the new component from the file's own header, not from
                ' strModuleName, so the file and the argument should agree.
                vbProj.VBComponents.Import(strModule)
            Catch ex As Exception
                strError = ex.Message
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Unlike LoadModule's Visio overload, an exception here returns False without writing it
        ''' into strError.
        ''' </summary>
        Public Shared Function LoadClassModule(ByVal visDoc As Visio.Document, ByVal strClassModuleName As String, ByVal strTemplatePath As String, Optional ByRef strError As String = "") As Boolean
            Try
                Dim vbProj As Vbe.Interop.VBProject = visDoc.VBProject
                Return LoadClassModule(vbProj, strClassModuleName, strTemplatePath, strError)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function LoadClassModule(ByVal wordDoc As Microsoft.Office.Interop.Word.Document, ByVal strClassModuleName As String, ByVal strTemplatePath As String) As Boolean
            Try
                Dim vbProj As Vbe.Interop.VBProject = wordDoc.VBProject
                Return LoadClassModule(vbProj, strClassModuleName, strTemplatePath)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' This follows LoadModule step for step, but uses the .cls extension, so a class module is
        ''' re-imported from strTemplatePath\strClassModuleName.cls.
        ''' </summary>
        Public Shared Function LoadClassModule(ByVal vbProj As Vbe.Interop.VBProject, ByVal strClassModuleName As String, ByVal strTemplatePath As String, Optional ByRef strError As String = "") As Boolean
            Dim strModule As String = strTemplatePath & "\" & strClassModuleName & ".cls"
            Try
                RemoveModule(vbProj, strClassModuleName, strError)
                If strError <> String.Empty Then
                    Return False
                End If
                vbProj.VBComponents.Import(strModule)
            Catch ex As Exception
                strError = ex.Message
                Return False
            End Try
            Return True
        End Function

        Public Shared Function LoadUserForm(ByVal visDoc As Visio.Document, ByVal strUserFormName As String, ByVal strTemplatePath As String) As Boolean
            Try
                Dim vbProj As Vbe.Interop.VBProject = visDoc.VBProject
                Return LoadUserForm(vbProj, strUserFormName, strTemplatePath)
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Removal errors are not examined here, because RemoveModule is called without strError;
        ''' the import of the .frm file is still attempted, and only its exception yields False.
        ''' </summary>
        Public Shared Function LoadUserForm(ByVal vbProj As Vbe.Interop.VBProject, ByVal strUserFormName As String, ByVal strTemplatePath As String) As Boolean
            Dim strModule As String = strTemplatePath & "\" & strUserFormName & ".frm"
            Try
                RemoveModule(vbProj, strUserFormName)
                vbProj.VBComponents.Import(strModule)
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

#End Region

#Region "Get Modules"

        Public Shared Function GetModule(ByVal visDoc As Visio.Document, ByVal strModuleName As String) As Vbe.Interop.VBComponent
            Try
                Dim vbProj As Vbe.Interop.VBProject = visDoc.VBProject
                Return GetModule(vbProj, strModuleName)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Shared Function GetModule(ByVal wordDoc As Microsoft.Office.Interop.Word.Document, ByVal strModuleName As String) As Vbe.Interop.VBComponent
            Try
                Dim vbProj As Vbe.Interop.VBProject = wordDoc.VBProject
                Return GetModule(vbProj, strModuleName)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' This is a linear scan that returns the first component whose name matches ignoring case.
        ''' An exception during enumeration also ends in Nothing, the same as "not found".
        ''' </summary>
        Public Shared Function GetModule(ByVal vbProj As Vbe.Interop.VBProject, ByVal strModuleName As String) As Vbe.Interop.VBComponent
            Try
                For Each vbComp As Vbe.Interop.VBComponent In vbProj.VBComponents
                    If vbComp.Name.ToLower = strModuleName.ToLower Then
                        Return vbComp
                    End If
                Next
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        Public Shared Function ModuleExists(ByVal visDoc As Visio.Document, ByVal strModuleName As String) As Boolean
            ' Any failure to reach the project also counts as "does not exist", because the Visio
            ' GetModule overload turns exceptions into Nothing.
            Return Not GetModule(visDoc, strModuleName) Is Nothing
        End Function

#End Region

#Region "Changes to Module Code"

        Public Shared Sub RemoveModuleCode(ByVal vbProj As Vbe.Interop.VBProject, ByVal strModuleName As String, Optional ByRef strError As String = "")
            Try
                ' Item looks the component up by name, so a missing module raises an exception
                ' that lands in strError, unlike GetModule, which just returns Nothing.
                Dim vbComp As Vbe.Interop.VBComponent = vbProj.VBComponents.Item(strModuleName)
                If Not vbComp Is Nothing Then
                    With vbComp.CodeModule
                        ' DeleteLines(1, CountOfLines) clears the whole code body but keeps the
                        ' component itself, so it stays in the project and keeps its name.
                        .DeleteLines(1, .CountOfLines)
                    End With
                End If
            Catch ex As Exception
                strError = ex.Message
            End Try
        End Sub

        ''' <summary>
        ''' Only errors from the inner call reach strError; an exception while reading
        ''' visDoc.VBProject is swallowed and leaves strError unchanged.
        ''' </summary>
        Public Shared Sub RemoveModuleCode(ByVal visDoc As Visio.Document, ByVal strModuleName As String, Optional ByRef strError As String = "")
            Try
                Dim vbProj As Vbe.Interop.VBProject = visDoc.VBProject
                RemoveModuleCode(vbProj, strModuleName, strError)
            Catch ex As Exception
            End Try
        End Sub

        Public Shared Sub RemoveModuleCode(ByVal xlBook As Excel.Workbook, ByVal strModuleName As String)
            Try
                Dim vbProj As Vbe.Interop.VBProject = xlBook.VBProject
                RemoveModuleCode(vbProj, strModuleName)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' The component must already exist, because the code is cleared and then reinserted into
        ''' it, not imported as a new component. A non-empty strError on entry makes this return
        ''' False straight away.
        ''' </summary>
        Public Shared Function LoadModuleCode(ByVal visDoc As Visio.Document, ByVal strModuleName As String, ByVal strTemplatePath As String, Optional ByRef strError As String = "") As Boolean
            RemoveModuleCode(visDoc, strModuleName, strError)
            If strError <> String.Empty Then
                Return False
            End If
            Dim strModule As String = strTemplatePath & "\" & strModuleName & ".bas"
            ' The .bas file is read from the same strTemplatePath\name.bas location that
            ' LoadModule uses.
            Dim strCode As String = SwFile.FileReadAll(strModule)
            ' An exported .bas file starts with an Attribute VB_Name header, which is part of the
            ' file format rather than the code body, so it is stripped before insertion. For the
            ' name "Utils", the text removed is Attribute VB_Name = "Utils" followed by CR LF. The
            ' match is exact, so different casing or bare LF line endings leave the header in
            ' place.
            Dim strVbName As String = "Attribute VB_Name = """ & strModuleName & """" & vbCrLf
            strCode = strCode.Replace(strVbName, "")
            Try
                Dim vbProj As Vbe.Interop.VBProject = visDoc.VBProject
                Dim vbComp As Vbe.Interop.VBComponent = vbProj.VBComponents.Item(strModuleName)
                Dim codeMod As Vbe.Interop.CodeModule = vbComp.CodeModule
                If Not codeMod Is Nothing Then
                    codeMod.InsertLines(1, strCode)
                End If
            Catch ex As Exception
                strError = ex.Message
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' This has no Try, so an exception while reading wordDoc.VBProject reaches the caller
        ''' instead of becoming False.
        ''' </summary>
        Public Shared Function ReplaceModuleCode(ByVal wordDoc As Microsoft.Office.Interop.Word.Document, ByVal strModuleName As String, ByVal strNewCode As String) As Boolean
            Dim vbProj As Vbe.Interop.VBProject = wordDoc.VBProject
            Return ReplaceModuleCode(vbProj, strModuleName, strNewCode)
        End Function

        Public Shared Function ReplaceModuleCode(ByVal vbProj As Vbe.Interop.VBProject, ByVal strModuleName As String, ByVal strNewCode As String) As Boolean
            Try
                Dim vbComp As Vbe.Interop.VBComponent = GetModule(vbProj, strModuleName)
                If vbComp Is Nothing Then
                    Return False
                End If
                Return ReplaceModuleCode(vbComp, strNewCode)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function ReplaceModuleCode(ByVal vbComp As Vbe.Interop.VBComponent, ByVal strNewCode As String) As Boolean
            Try
                Dim codeMod As Vbe.Interop.CodeModule = vbComp.CodeModule
                If Not codeMod Is Nothing Then
                    codeMod.DeleteLines(1, codeMod.CountOfLines)
                    codeMod.InsertLines(1, strNewCode)
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function

        ''' <summary>
        ''' Any error jumps to Err_ and ends the sub silently, including a missing module or
        ''' procedure. So calling this for a procedure that is not there is harmless, which is what
        ''' AddProcedure relies on.
        ''' </summary>
        Public Shared Sub RemoveProcedure(ByVal vbProj As Vbe.Interop.VBProject, ByVal strModuleName As String, ByVal strProcedureName As String)
            On Error GoTo Err_
            With vbProj.VBComponents.Item(strModuleName).CodeModule
                ' vbext_pk_Proc selects a Sub or Function, not a Property procedure. The start
                ' line and line count describe the same block, so DeleteLines removes exactly that
                ' procedure's span.
                Dim nLine As Integer = .ProcStartLine(strProcedureName, Microsoft.Vbe.Interop.vbext_ProcKind.vbext_pk_Proc)
                Dim nLines As Integer = .ProcCountLines(strProcedureName, Microsoft.Vbe.Interop.vbext_ProcKind.vbext_pk_Proc)
                .DeleteLines(nLine, nLines)
            End With
Err_:
        End Sub

        Public Shared Sub AddProcedure(ByVal xlBook As Excel.Workbook, ByVal strModuleName As String, ByVal strProcedureName As String, ByVal strProcedureCode As String)
            Try
                Dim vbProj As Vbe.Interop.VBProject = xlBook.VBProject
                AddProcedure(vbProj, strModuleName, strProcedureName, strProcedureCode)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Any old copy of the procedure is removed before the new code is appended, so calling
        ''' this again replaces the procedure instead of creating a duplicate. Errors from the Item
        ''' lookup below are not caught here.
        ''' </summary>
        Public Shared Sub AddProcedure(ByVal vbProj As Vbe.Interop.VBProject, ByVal strModuleName As String, ByVal strProcedureName As String, ByVal strProcedureCode As String)
            RemoveProcedure(vbProj, strModuleName, strProcedureName)
            With vbProj.VBComponents.Item(strModuleName).CodeModule
                Dim nLine As Integer = .CountOfLines + 1
                .InsertLines(nLine, strProcedureCode)
            End With
        End Sub

        ''' <summary>
        ''' Only an exception while reading VBProject produces String.Empty; whatever the inner
        ''' overload returns, including Nothing, is passed through unchanged.
        ''' </summary>
        Public Shared Function GetProcedureCode(ByVal xlBook As Excel.Workbook, ByVal strModuleName As String, ByVal strProcedureName As String) As String
            Try
                Dim vbProj As Vbe.Interop.VBProject = xlBook.VBProject
                Return GetProcedureCode(vbProj, strModuleName, strProcedureName)
            Catch ex As Exception
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' On any error, control jumps to Err_ and leaves the function without a Return, so the
        ''' result is Nothing rather than String.Empty.
        ''' </summary>
        Public Shared Function GetProcedureCode(ByVal vbProj As Vbe.Interop.VBProject, ByVal strModuleName As String, ByVal strProcedureName As String) As String
            On Error GoTo Err_
            With vbProj.VBComponents.Item(strModuleName).CodeModule
                Dim nLine As Integer = .ProcStartLine(strProcedureName, Microsoft.Vbe.Interop.vbext_ProcKind.vbext_pk_Proc)
                Dim nLines As Integer = .ProcCountLines(strProcedureName, Microsoft.Vbe.Interop.vbext_ProcKind.vbext_pk_Proc)
                ' The text is read with the same start line and line count that RemoveProcedure
                ' deletes, so the returned text is exactly the block that a later AddProcedure
                ' would replace.
                Return .Lines(nLine, nLines)
            End With
Err_:
        End Function

        ''' <summary>
        ''' This returns the whole code body as one string; a missing module or any other error
        ''' gives String.Empty.
        ''' </summary>
        Public Shared Function GetModuleCode(ByVal visDoc As Visio.Document, ByVal strModuleName As String) As String
            On Error GoTo Err_
            Dim vbProj As Vbe.Interop.VBProject = visDoc.VBProject()
            With vbProj.VBComponents.Item(strModuleName).CodeModule
                Return .Lines(1, .CountOfLines)
            End With
Err_:
            Return String.Empty
        End Function

#End Region

    End Class
End Namespace
