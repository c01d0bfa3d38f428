' Stand-in for the VBA project model of Office documents (no Office here): modules and references are kept as text and names, nothing is compiled or run.
Namespace Microsoft.Vbe.Interop

    Public Enum vbext_ComponentType
        vbext_ct_StdModule = 1
        vbext_ct_ClassModule = 2
        vbext_ct_Document = 100
    End Enum

    Public Enum vbext_ProcKind
        vbext_pk_Proc = 0
    End Enum

    Public Class VBProject
        Public Property Name As String = "VBAProject"
        Public ReadOnly Property References As New References
        Public ReadOnly Property VBComponents As New VBComponents
        ''' <summary>A document's project; the host names the document's own module (Visio's ThisDocument), there from the start.</summary>
        Public Sub New(Optional documentModuleName As String = Nothing)
            If documentModuleName IsNot Nothing Then VBComponents.Items.Add(New VBComponent With {.Name = documentModuleName, .Type = vbext_ComponentType.vbext_ct_Document})
        End Sub
    End Class

    Public Class Reference
        Public Property Name As String = String.Empty
        Public Property FullPath As String = String.Empty
        Public Property Guid As String = String.Empty
        ''' <summary>
        ''' Here a reference counts as broken only when it has a path and no file exists there, so
        ''' one without a path never is; the real property checks the reference's registration
        ''' instead.
        ''' </summary>
        Public ReadOnly Property IsBroken As Boolean
            Get
                Return FullPath <> String.Empty AndAlso Not IO.File.Exists(FullPath)
            End Get
        End Property
    End Class

    Public Class References
        Implements IEnumerable
        Private ReadOnly Items As New List(Of Reference)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As Reference
            Get
                If TypeOf index Is String Then Return Items.Find(Function(r) String.Equals(r.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                Return Items(CInt(index) - 1)
            End Get
        End Property
        Public Function AddFromFile(fileName As String) As Reference
            Dim r As New Reference With {.FullPath = fileName, .Name = IO.Path.GetFileNameWithoutExtension(fileName.Replace("\"c, "/"c))}
            Items.Add(r)
            Return r
        End Function
        Public Sub Remove(reference As Reference)
            Items.Remove(reference)
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class

    Public Class CodeModule
        Friend ReadOnly Code As New List(Of String)
        Public ReadOnly Property CountOfLines As Integer
            Get
                Return Code.Count
            End Get
        End Property
        Public ReadOnly Property Lines(startLine As Integer, count As Integer) As String
            Get
                Return String.Join(vbCrLf, Code.Skip(startLine - 1).Take(count))
            End Get
        End Property
        Private Function ProcLine(procName As String) As Integer
            Dim pattern = "^\s*((Public|Private|Friend)\s+)?(Static\s+)?(Sub|Function|Property\s+(Get|Let|Set))\s+" & System.Text.RegularExpressions.Regex.Escape(procName) & "\b"
            Return Code.FindIndex(Function(l) System.Text.RegularExpressions.Regex.IsMatch(l, pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase))
        End Function
        ''' <summary>First line (from 1) of the procedure, counting the blank and comment lines above it.</summary>
        Public ReadOnly Property ProcStartLine(procName As String, procKind As vbext_ProcKind) As Integer
            Get
                ' This stub ignores procKind and uses the first Sub, Function or Property of that
                ' name, whereas the real member tells Property Get, Let and Set apart by kind.
                Dim i = ProcLine(procName)
                If i < 0 Then Throw New ArgumentException("Sub or Function not defined")
                While i > 0 AndAlso (Code(i - 1).Trim() = String.Empty OrElse Code(i - 1).Trim().StartsWith("'"))
                    i -= 1
                End While
                Return i + 1
            End Get
        End Property
        Public ReadOnly Property ProcCountLines(procName As String, procKind As vbext_ProcKind) As Integer
            Get
                Dim i = ProcLine(procName)
                If i < 0 Then Throw New ArgumentException("Sub or Function not defined")
                Dim e = Code.FindIndex(i, Function(l) System.Text.RegularExpressions.Regex.IsMatch(l, "^\s*End\s+(Sub|Function|Property)\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase))
                If e < 0 Then e = Code.Count - 1
                Return e + 2 - ProcStartLine(procName, procKind)
            End Get
        End Property
        Public Sub InsertLines(line As Integer, text As String)
            Code.InsertRange(Math.Min(Math.Max(line - 1, 0), Code.Count), text.Replace(vbCrLf, vbLf).Split(ControlChars.Lf))
        End Sub
        Public Sub DeleteLines(startLine As Integer, Optional count As Integer = 1)
            If startLine < 1 OrElse startLine > Code.Count Then Return
            Code.RemoveRange(startLine - 1, Math.Min(count, Code.Count - startLine + 1))
        End Sub
    End Class

    Public Class VBComponent
        Public Property Name As String = String.Empty
        Public Property [Type] As vbext_ComponentType = vbext_ComponentType.vbext_ct_StdModule
        Public ReadOnly Property CodeModule As New CodeModule
        ''' <summary>Writes the module as a .bas text file.</summary>
        Public Sub Export(fileName As String)
            ' Only the VB_Name attribute and the code lines are written, without the VERSION and
            ' BEGIN header the real VBE puts in exported class modules.
            IO.File.WriteAllText(fileName, "Attribute VB_Name = """ & Name & """" & vbCrLf & String.Join(vbCrLf, CodeModule.Code))
        End Sub
    End Class

    Public Class VBComponents
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of VBComponent)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As VBComponent
            Get
                If TypeOf index Is String Then
                    Dim c = Items.Find(Function(x) String.Equals(x.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                    If c Is Nothing Then Throw New ArgumentException("Subscript out of range")
                    Return c
                End If
                Return Items(CInt(index) - 1)
            End Get
        End Property
        ''' <summary>Reads a module file; its name comes from the Attribute VB_Name line, else the file name.</summary>
        Public Function Import(fileName As String) As VBComponent
            Dim c As New VBComponent With {.Name = IO.Path.GetFileNameWithoutExtension(fileName.Replace("\"c, "/"c))}
            For Each line In IO.File.ReadAllLines(fileName)
                If line.StartsWith("Attribute VB_Name", StringComparison.OrdinalIgnoreCase) Then
                    c.Name = line.Substring(line.IndexOf("="c) + 1).Trim().Trim(""""c)
                ElseIf Not line.StartsWith("Attribute ", StringComparison.OrdinalIgnoreCase) Then
                    c.CodeModule.Code.Add(line)
                End If
            Next
            If fileName.EndsWith(".cls", StringComparison.OrdinalIgnoreCase) Then c.Type = vbext_ComponentType.vbext_ct_ClassModule
            ' An existing component with the same name is replaced here, while the real VBE keeps
            ' it and gives the imported module a new, numbered name.
            Items.RemoveAll(Function(x) String.Equals(x.Name, c.Name, StringComparison.OrdinalIgnoreCase))
            Items.Add(c)
            Return c
        End Function
        Public Sub Remove(component As VBComponent)
            Items.Remove(component)
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray().GetEnumerator()
        End Function
    End Class
End Namespace
