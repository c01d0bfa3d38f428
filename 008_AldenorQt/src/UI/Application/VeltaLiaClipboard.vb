' Copy and paste between tree nodes, file lists, e-mail lists and outside programs is handled
' here, and dropped or pasted data is classified by its formats. SetClipboardParams puts only a
' text form of the parameters on the system clipboard under a custom format and keeps the live
' object in a shared field of this process. GetDataObjectType checks that custom format first,
' then generic formats such as file drops, Outlook descriptors and stencil masters.
' VeltaLiaClipboardParameters keeps the parameters as key/value pairs and matches the stored
' process id against the current one, so a paste inside the same instance can use the shared
' object and a paste from another instance falls back to other handling.
Imports Aldenor.IO

Namespace UI.Application

Public Class VeltaLiaClipboard

    ''' <summary>
    ''' Clear resets this to Copy, so after a clear any later paste is treated as a copy.
    ''' </summary>
    Public Shared Action As VeltaLiaClipboardAction ' Determines if Copy of Cut and Paste is performed
    ''' <summary>
    ''' Lives only in this process; the system clipboard never holds this object.
    ''' VeltaLiaClipboardParameters.GetDataObjectType reports TreeNode only when this field holds a
    ''' VeltaLiaTreeNode.
    ''' </summary>
    Public Shared CurrentObject As Object = Nothing ' Object Copied
    ''' <summary>
    ''' The same name is used to store the data and to look for it, so it must not change while
    ''' another running instance still uses the old name.
    ''' </summary>
    Public Shared ClipboardFormat As String = GetType(VeltaLiaClipboardParameters).FullName ' this is the only object that can be copied

    Public Shared Sub Clear()
        System.Windows.Forms.Clipboard.Clear()
        CurrentObject = Nothing
        Action = VeltaLiaClipboardAction.Copy
    End Sub

    ''' <summary>
    ''' Call with parameters from CreateParamsForObject. The parameters go on the clipboard as their
    ''' ";"-joined ToString text, which the string constructor parses back. The object and action
    ''' are kept in the shared fields.
    ''' </summary>
    Public Shared Sub SetClipboardParams(ByVal obj As Object, ByVal qtClipboardParams As VeltaLiaClipboardParameters, ByVal intAction As VeltaLiaClipboardAction)
        System.Windows.Forms.Clipboard.Clear()
        System.Windows.Forms.Clipboard.SetData(ClipboardFormat, qtClipboardParams.ToString)
        CurrentObject = obj
        Action = intAction
    End Sub

    Public Shared Function GetDataObjectType(ByVal data As System.Windows.Forms.IDataObject) As VeltaLiaDataObjectType
        Dim blnFound As Boolean = False
        ' Under Mono an empty clipboard gives Nothing where Windows gives an empty data object.
        If data Is Nothing Then Return VeltaLiaDataObjectType.Unknown

        Dim data2 As String()
        ' Passing True also lists formats the data can be converted to, not only those stored
        ' natively.
        data2 = data.GetFormats(True)

        'First check if there is ClipboardFormat
        If Array.IndexOf(data2, ClipboardFormat) >= 0 Then
            Dim clipboardParams As VeltaLiaClipboardParameters = New VeltaLiaClipboardParameters(data)
            Return clipboardParams.GetDataObjectType
        End If

        'Now check for Generic Atrributes
        For Each sAttr In data2
            Select Case sAttr
                Case "FileDrop"
                    Dim ds As String()
                    ds = data.GetData(sAttr, True)

                    'Check whether any of the dropped items is a folder
                    For Each strFile In ds
                        If SwDirectory.DirectoryExists(strFile) Then
                            Return VeltaLiaDataObjectType.FileDropWithFolders
                        End If
                    Next
                    Return VeltaLiaDataObjectType.FileDrop
                Case "Object Descriptor"
                    Dim objData As Object = data.GetData("Object Descriptor")
                    If objData Is Nothing Then GoTo skip  'No description
                    If Not TypeOf objData Is System.IO.MemoryStream Then GoTo skip

                    Dim strResult As String = String.Empty
                    ' Each nonzero byte becomes one character and zero bytes are dropped, so bytes
                    ' 'O',0,'u',0,'t' give "Out". The search for "outlook" ignores case.
                    Dim bytes As Byte() = CType(objData, System.IO.MemoryStream).ToArray
                    For Each b As Byte In bytes
                        If b <> 0 Then
                            strResult &= Convert.ToChar(b)
                        End If
                    Next

                    If strResult.ToLower.Contains("outlook") Then
                        Return VeltaLiaDataObjectType.OutlookMsg
                    End If
                Case GetType(Global.Aldenor.Qt.Node.Stencils.VeltaLiaStencilMaster).FullName
                    Return VeltaLiaDataObjectType.StencilMaster
            End Select

skip:
        Next

        ' Checked only after the loop found no match, so a file drop or an Outlook descriptor
        ' listed alongside it takes precedence.
        If Array.IndexOf(data2, "FileGroupDescriptor") >= 0 Then
            Return VeltaLiaDataObjectType.OutlookAttachments
        End If

        Return VeltaLiaDataObjectType.Unknown
    End Function

End Class

Public Class VeltaLiaClipboardParameters
    ''' <summary>
    ''' Holds every value; the typed properties below read and write this collection under fixed
    ''' lower-case keys.
    ''' </summary>
    Dim mvarParams As New SwParameterCollection
    Public Property Params() As SwParameterCollection
        Get
            Return mvarParams
        End Get
        Set(ByVal value As SwParameterCollection)
            mvarParams = value
        End Set
    End Property
    Public Property ProcessId() As Integer
        Get
            ' A missing key reads as 0 here and as an empty string in the string properties.
            Return Params.GetParameterInteger("processid", 0)
        End Get
        Set(ByVal value As Integer)
            Params.SetParameterValue("processid", value.ToString)
        End Set
    End Property

    Public Property ObjectType() As String
        Get
            Return Params.GetParameterString("objecttype", "")
        End Get
        Set(ByVal value As String)
            Params.SetParameterValue("objecttype", value.ToString)
        End Set
    End Property

    Public Property ProjectId() As Integer
        Get
            Return Params.GetParameterInteger("projectid", 0)
        End Get
        Set(ByVal value As Integer)
            Params.SetParameterValue("projectid", value.ToString)
        End Set
    End Property

    Public Property StencilMasterName() As String
        Get
            Return Params.GetParameterString("stencilmaster", "")
        End Get
        Set(ByVal value As String)
            Params.SetParameterValue("stencilmaster", value)
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal strParams As String)

        ' Uses the ";" separator that ToString writes, with "=" between key and value, so the text
        ' from SetClipboardParams parses back into the same keys.
        Params = SwParameterCollection.FromString(strParams, ";", "=")

    End Sub

    Public Sub New(ByVal data As System.Windows.Forms.IDataObject)
        Me.New(data.GetData(VeltaLiaClipboard.ClipboardFormat, True).ToString)
    End Sub

    Public Overrides Function ToString() As String
        Return Params.ToString(";")
    End Function

    ''' <summary>
    ''' A matching process id means the data came from this running instance. Tree nodes also need
    ''' CurrentObject to still be a tree node, else Unknown. File and e-mail lists from another
    ''' instance are reported as FileDrop. Any other object type leaves the enum at its default
    ''' value.
    ''' </summary>
    Public Function GetDataObjectType() As VeltaLiaDataObjectType
        Dim enumDataObjType As VeltaLiaDataObjectType
        Select Case ObjectType
            Case GetType(UI.Tree.VeltaLiaTreeNode).FullName
                If ProcessId() = Process.GetCurrentProcess.Id Then
                    If TypeOf VeltaLiaClipboard.CurrentObject Is UI.Tree.VeltaLiaTreeNode Then
                        enumDataObjType = VeltaLiaDataObjectType.TreeNode
                    Else
                        enumDataObjType = VeltaLiaDataObjectType.Unknown
                    End If
                Else
                    enumDataObjType = VeltaLiaDataObjectType.TreeNodeFromOtherStudio
                End If
            Case GetType(Global.Aldenor.Qt.Node.Files.VeltaLiaFileList).FullName
                If ProcessId() = Process.GetCurrentProcess.Id Then
                    enumDataObjType = VeltaLiaDataObjectType.QtFileList
                Else
                    enumDataObjType = VeltaLiaDataObjectType.FileDrop
                End If
            Case GetType(Global.Aldenor.Qt.Node.Communications.VeltaLiaEmailList).FullName
                If ProcessId() = Process.GetCurrentProcess.Id Then
                    enumDataObjType = VeltaLiaDataObjectType.QtEmailList
                Else
                    enumDataObjType = VeltaLiaDataObjectType.FileDrop
                End If
            Case Else

        End Select
        Return enumDataObjType
    End Function

    ''' <summary>
    ''' Stamps the object's full type name, the current process id and the project id; prj must not
    ''' be Nothing. StencilMasterName is not set here.
    ''' </summary>
    Public Shared Function CreateParamsForObject(ByVal obj As Object, ByVal prj As Global.Aldenor.Qt.Node.Projects.VeltaLiaProject) As VeltaLiaClipboardParameters
        Dim qtClipboardParams As New VeltaLiaClipboardParameters
        qtClipboardParams.ObjectType = obj.GetType.FullName
        qtClipboardParams.ProcessId = Process.GetCurrentProcess.Id
        qtClipboardParams.ProjectId = prj.ProjectID

        Return qtClipboardParams
    End Function
End Class

End Namespace
