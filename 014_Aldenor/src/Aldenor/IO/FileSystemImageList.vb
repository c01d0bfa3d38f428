Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Aldenor.Drawing

Namespace Aldenor.IO
''' <summary>
''' Keeps a small and a large image list of shell icons for file lists. An icon's index must be the
''' same in both lists, so every add goes to both.
''' </summary>
Public Class FileSystemImageList

    ' ======================================================================================
    ' Declarations             
    '
    Inherits Component

    ' Win32 Shell32 imports and support          
    ' Provides the interop imports and support for Win32 resources from
    ' Win32 Shell32.dll and other supporting dlls
    ' ---------------------------------------------------------------------------------------
    <CLSCompliant(False)> Public Class Shell32

        ' Constants
        ' ------------------------------------------------------------------------------------
        Public Const MAX_PATH As Integer = 256

        Public szDisplayName As String

        ''' <summary>
        ''' The SHFILEINFO structure contains information about a file
        ''' object.
        ''' </summary>
        Public Structure SHFILEINFO
            ''' <summary>
            ''' Field order and sizes must match the native SHFILEINFO. SHGetFileInfo fills this
            ''' structure and receives its size from Marshal.SizeOf.
            ''' </summary>
            Public hIcon As IntPtr
            Public iIcon As Integer
            Public dwAttributes As UInt32
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
        End Structure

        ''' <summary>
        ''' The SHGetFileInfo function retrieves information about an 
        ''' object in the file system.
        ''' </summary>
        ''' <param name="pszPath">
        ''' The file path or file path and name of file to retrieve information
        ''' about.
        ''' </param>
        ''' <param name="dwFileAttributes">
        ''' A combination of one or more file attribute flags, if 
        ''' uFlags does not include the SHGFI_USEFILEATTRIBUTES value.
        ''' </param>
        ''' <param name="psfi">
        ''' Pointer to a SHFILEINFO structure to receive the file 
        ''' information.
        ''' </param>
        ''' <param name="cbFileInfo">
        ''' The size, in bytes, of the SHFILEINFO structure pointed to by
        ''' the psfi parameter.
        ''' </param>
        ''' <param name="uFlags">
        ''' The flags that specify the file information to retrieve.
        ''' </param>
        <System.Runtime.InteropServices.DllImport("Shell32.dll")> Public Shared Function SHGetFileInfo( _
            ByVal pszPath As String, _
            ByVal dwFileAttributes As UInt32 _
            , ByRef psfi As SHFILEINFO _
            , ByVal cbFileInfo As UInt32 _
            , ByVal uFlags As UInt32 _
            ) As IntPtr

        End Function

        ''' <summary>
        ''' Sequential layout keeps the fields in the native order that SHBrowseForFolder reads.
        ''' </summary>
        <StructLayoutAttribute(LayoutKind.Sequential)> Public Structure BROWSEINFO
            Public hwndOwner As IntPtr
            Public pidlRoot As IntPtr
            Public pszDisplayName As IntPtr
            <MarshalAs(UnmanagedType.LPTStr)> Public lpszTitle As String
            Public ulFlags As UInt32
            Public lpfn As IntPtr
            Public lParam As Int32
            Public iImage As IntPtr
        End Structure

        'Constants
        ' from Shlobj.h        

        Public Shared BIF_RETURNONLYFSDIRS As UInt32 = 1
        Public Shared BIF_DONTGOBELOWDOMAIN As UInt32 = 2
        Public Shared BIF_STATUSTEXT As UInt32 = 4
        Public Shared BIF_RETURNFSANCESTORS As UInt32 = 8
        Public Shared BIF_EDITBOX As UInt32 = 16
        Public Shared BIF_VALIDATE As UInt32 = 32
        Public Shared BIF_NEWDIALOGSTYLE As UInt32 = 64
        ''' <summary>
        ''' 64 Or 16 gives 80.
        ''' </summary>
        Public Shared BIF_USENEWUI As UInt32 = (BIF_NEWDIALOGSTYLE Or BIF_EDITBOX)
        Public Shared BIF_BROWSEINCLUDEURLS As UInt32 = 128
        Public Shared BIF_BROWSEFORCOMPUTER As UInt32 = 4096
        Public Shared BIF_BROWSEFORPRINTER As UInt32 = 8192
        Public Shared BIF_BROWSEINCLUDEFILES As UInt32 = 16384
        Public Shared BIF_SHAREABLE As UInt32 = 32768

        <System.Runtime.InteropServices.DllImport("Shell32.dll")> Public Shared Function SHBrowseForFolder _
        (ByRef lpbi As BROWSEINFO) As IntPtr
        End Function

        <System.Runtime.InteropServices.DllImport("Shell32.dll")> Public Shared Function SHGetPathFromIDList( _
            ByVal pidl As IntPtr _
            , ByVal pszPath As IntPtr) As UInt32
        End Function


        '''<summary>
        ''' Contains a list of item identifiers. The list is usually 
        ''' null-terminated.
        ''' </summary>
        ''' <remarks>When used without qualification, this structure refers to the SHITEMIDLIST structure. To differentiate between ITEMIDLIST and SHITEMIDLIST, specify one of the concrete structures in your Declare statement instead of ITEMIDLST.</remarks>
        Public Structure ITEMIDLIST
            Public mkid As SHITEMID
        End Structure

        '''<summary>
        ''' Contains an item identifier. The first 2 bytes of the structure 
        ''' specify the size of the identifier. The actual size of each 
        ''' identifier is variable, based on the requirements of the 
        ''' particular folder or namespace. The last 2 bytes are zero, and 
        ''' indicate the end of the list.
        ''' </summary>
        Public Structure SHITEMID
            <MarshalAs(UnmanagedType.LPArray)> Public cb As UInt16
            Public abID As Byte()
        End Structure

        ''' <summary>
        ''' The SHGFI_* constants represent the uFlags parameter values
        ''' that can be passed to the SHGetFileInfo function.
        ''' </summary>
        Public Shared SHGFI_ICON As UInt32 = Convert.ToUInt32(256) '0x000000100
        Public Shared SHGFI_DISPLAYNAME As UInt32 = Convert.ToUInt32(512) '0x000000200     
        Public Shared SHGFI_TYPENAME As UInt32 = Convert.ToUInt32(1024) '0x000000400     
        Public Shared SHGFI_ATTRIBUTES As UInt32 = Convert.ToUInt32(2048) '0x000000800     
        Public Shared SHGFI_ICONLOCATION As UInt32 = Convert.ToUInt32(4096) '0x000001000     
        Public Shared SHGFI_EXETYPE As UInt32 = Convert.ToUInt32(8192) '0x000002000     
        Public Shared SHGFI_SYSICONINDEX As UInt32 = Convert.ToUInt32(16384) '0x000004000     
        Public Shared SHGFI_LINKOVERLAY As UInt32 = Convert.ToUInt32(32768) '0x000008000 
        Public Shared SHGFI_SELECTED As UInt32 = Convert.ToUInt32(65536) ' 0x000010000 
        Public Shared SHGFI_ATTR_SPECIFIED As UInt32 = Convert.ToUInt32(131072) '0x000020000 
        ''' <summary>
        ''' Zero, so SHGetFileInfo returns a large icon whenever SHGFI_SMALLICON is not set.
        ''' </summary>
        Public Shared SHGFI_LARGEICON As UInt32 = Convert.ToUInt32(0) '0x000000000     
        Public Shared SHGFI_SMALLICON As UInt32 = Convert.ToUInt32(1) '0x000000001     
        Public Shared SHGFI_OPENICON As UInt32 = Convert.ToUInt32(2) '0x000000002     
        Public Shared SHGFI_SHELLICONSIZE As UInt32 = Convert.ToUInt32(4) '0x000000004     
        Public Shared SHGFI_PIDL As UInt32 = Convert.ToUInt32(8) '0x000000008     
        Public Shared SHGFI_USEFILEATTRIBUTES As UInt32 = Convert.ToUInt32(16) '0x000000010     
        Public Shared SHGFI_ADDOVERLAYS As UInt32 = Convert.ToUInt32(32) ' 0x000000020     
        Public Shared SHGFI_OVERLAYINDEX As UInt32 = Convert.ToUInt32(64) ' 0x000000040 
        ''' <summary>
        ''' Has the same value as SHGFI_USEFILEATTRIBUTES, but it goes in the attributes argument,
        ''' not the flags.
        ''' </summary>
        Public Shared FILE_ATTRIBUTE_DIRECTORY As UInt32 = Convert.ToUInt32(16)
        Public Shared FILE_ATTRIBUTE_NORMAL As UInt32 = Convert.ToUInt32(128)

    End Class

    ' win32 User32.dll imports and support        
    Public Class User32

        ''' <summary>
        ''' The DestroyIcon function destroys an icon and frees any memory 
        ''' the icon occupied. DestroyIcon should be called after the
        ''' particular icon is used.
        ''' </summary>
        ''' <param name="hIcon">Handle to the icon to be destroyed. The icon 
        ''' must not be in use.</param>
        ''' <returns>
        ''' If the function succeeds, the return value is nonzero. If the
        ''' function fails, the return value is zero. To get extended error 
        ''' information, call GetLastError.
        ''' </returns>
        <System.Runtime.InteropServices.DllImport("User32.dll")> Public Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Int32

        End Function

    End Class

    'Constants
    Public Const FolderClosedIconIndex As Integer = 0
    ''' <summary>
    ''' These index constants hold only because InitializeComponent adds the closed folder, open
    ''' folder and generic file images in that order.
    ''' </summary>
    Public Const FolderOpenIconIndex As Integer = 1
    Public Const FileGenericIconIndex As Integer = 2

    'Member Variables
    Const CLASS_FILESYSTEMIMAGELIST As String = "FileSystemImageList"

    ' The collection of Icon indices (positions within the image list)
    ' keyed by the extension for which the icons are associated
    Dim theExtensionIconIndex As Hashtable

    ' The Icon collections that contain the Icon images and help to
    ' draw them
    Private theSmallImageList As ImageList
    Private theLargeImageList As ImageList

    Dim theShell32 As New Shell32
    Dim dictFileExtToTypeName As New Generic.Dictionary(Of String, String)

    'Constructor
    Public Sub New(ByVal container As System.ComponentModel.IContainer)

        '----------------------------------------------
        'REQUIRED for Windows.Forms class composition designer support
        container.Add(Me)
        '----------------------------------------------

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Builds the same lists as the designer constructor, but the component is not added to any
    ''' container.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub InitializeComponent()
        theSmallImageList = New ImageList
        theSmallImageList.ColorDepth = ColorDepth.Depth8Bit
        theSmallImageList.ImageSize = New Size(16, 16)
        theSmallImageList.TransparentColor = Color.Transparent
        theLargeImageList = New ImageList
        theLargeImageList.ColorDepth = ColorDepth.Depth8Bit
        theLargeImageList.ImageSize = New Size(64, 64)
        theLargeImageList.TransparentColor = Color.Transparent

        theExtensionIconIndex = New Hashtable

        AddFolderIcon(Shell32.SHGFI_LARGEICON)
        AddFolderIcon(Shell32.SHGFI_OPENICON)

        AddFileIcon(Nothing)

        dictFileExtToTypeName.Add(".stexp", "Studio Export File")

    End Sub

    'Properties
    Public ReadOnly Property SmallImageList() As ImageList
        Get
            Return theSmallImageList
        End Get
    End Property

    Public ReadOnly Property LargeImageList() As ImageList
        Get
            Return theLargeImageList
        End Get
    End Property


    ''' <summary>
    ''' Adds one folder icon to both lists. The large image comes from the shell and the small one
    ''' from the embedded FolderIcon.bmp, so both folder entries share that small image.
    ''' </summary>
    Private Sub AddFolderIcon(ByVal flags As UInt32)

        Try
            flags = flags Or FileSystemImageList.Shell32.SHGFI_ICON Or FileSystemImageList.Shell32.SHGFI_USEFILEATTRIBUTES

            ' Determine the Icon from the System Imagelist by
            ' setting the file name to "*" and using the FILE_ATTRIBUTE_NORMAL
            ' attribute and the shell32.SHFILEINFO_USEFILEATTRIBUTES flag.
            ' The return value is the index of the image in the Image List,
            ' which is the property from the structure
            Dim fileInfo As New Shell32.SHFILEINFO
            ' SHGFI_USEFILEATTRIBUTES makes the shell answer from the directory attribute alone,
            ' so no real folder path is needed.
            Call FileSystemImageList.Shell32.SHGetFileInfo(Nothing, FileSystemImageList.Shell32.FILE_ATTRIBUTE_DIRECTORY, fileInfo, Marshal.SizeOf(fileInfo), flags)

            Dim icon As Icon = Icon.FromHandle(fileInfo.hIcon)
            theLargeImageList.Images.Add(icon)
            ' Icon.FromHandle does not take ownership of the handle, so the handle is freed here
            ' explicitly.
            FileSystemImageList.User32.DestroyIcon(fileInfo.hIcon)

            theSmallImageList.Images.Add(SwImage.LoadImageFromAssembly("FolderIcon.bmp", ""))
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Adds the shell icon for the file's type to both lists and records its index under the
    ''' extension. When strFileName is Nothing, it adds the generic file icon without recording it.
    ''' </summary>
    Private Function AddFileIcon(ByVal strFileName As String) As Integer

        Try
            Dim strExt As String = "." & SwFile.FileSpecFileExt(strFileName)

            Dim bmpResult As Bitmap = Nothing

            Dim icn As Icon = Nothing
            Dim fileInfo As New FileSystemImageList.Shell32.SHFILEINFO
            ' With SHGFI_USEFILEATTRIBUTES only the name matters, so the file does not have to
            ' exist.
            Call FileSystemImageList.Shell32.SHGetFileInfo(strFileName, Shell32.FILE_ATTRIBUTE_NORMAL, fileInfo, System.Runtime.InteropServices.Marshal.SizeOf(fileInfo), Shell32.SHGFI_USEFILEATTRIBUTES Or Shell32.SHGFI_ICON)
            icn = Icon.FromHandle(fileInfo.hIcon)

            ' The bitmap is made before DestroyIcon, because the Icon wraps the handle that
            ' DestroyIcon frees.
            bmpResult = FileSystemIconToBitmap(icn)

            theLargeImageList.Images.Add(bmpResult)
            User32.DestroyIcon(fileInfo.hIcon)

            fileInfo = New Shell32.SHFILEINFO
            Call FileSystemImageList.Shell32.SHGetFileInfo(strFileName, FileSystemImageList.Shell32.FILE_ATTRIBUTE_NORMAL, fileInfo, System.Runtime.InteropServices.Marshal.SizeOf(fileInfo), FileSystemImageList.Shell32.SHGFI_ICON Or Shell32.SHGFI_SMALLICON Or Shell32.SHGFI_USEFILEATTRIBUTES)
            icn = Icon.FromHandle(fileInfo.hIcon)

            bmpResult = FileSystemIconToBitmap(icn)


            theSmallImageList.Images.Add(bmpResult)
            User32.DestroyIcon(fileInfo.hIcon)

            If Not (strFileName Is Nothing) Then
                ' The last small index is also the large one, because both lists gained one image
                ' in this call.
                Dim intIndex As Integer = SmallImageList.Images.Count - 1
                theExtensionIconIndex.Add(strExt, intIndex)
                Return intIndex
            End If

            Return FileGenericIconIndex
        Catch ex As Exception
            Return FileGenericIconIndex
        End Try

    End Function

    ''' <summary>
    ''' Icon.ToBitmap yields a separate Bitmap, so the result stays usable after the icon handle is
    ''' destroyed.
    ''' </summary>
    Public Shared Function FileSystemIconToBitmap(ByVal iconSource As Icon) As Bitmap

        Dim bmpResult As Bitmap = iconSource.ToBitmap()

        Return bmpResult
    End Function

    Public Function GetTheFileIconIndex(ByVal filename As String) As Integer

        ' Also true for Nothing, because VB string comparison treats Nothing as empty.
        If filename = String.Empty Then
            Return FileGenericIconIndex
        End If

        ' Find the extension of the file and see if an icon is
        ' associated with it.

        Dim extensionStartIndex As Integer = filename.LastIndexOf(".")
        If extensionStartIndex > -1 Then
            ' The extension keeps its dot and starts at the last one, so "a.tar.GZ" gives ".GZ".
            ' Keys are case-sensitive, so ".GZ" and ".gz" each get their own icon.
            Dim extension As String = filename.Substring(extensionStartIndex)
            If theExtensionIconIndex.ContainsKey(extension) = False Then
                Return AddFileIcon(extension)
            End If

            ' An icon Is associated with the file extension.
            Return CInt(theExtensionIconIndex.Item(extension))
        End If

        ' The filename doesn't contain an extension.  
        ' Return the file as a generic Icon.
        Return FileGenericIconIndex


    End Function

    ''' <summary>
    ''' Accepts a file name or a bare extension; "txt" is first turned into ".txt". Results are
    ''' cached per lower-cased extension, so "A.TXT" and "b.txt" share one entry.
    ''' </summary>
    Public Function GetTheFileTypeName(ByVal strFileNameOrExt As String) As String

        If Not strFileNameOrExt.Contains(".") Then
            strFileNameOrExt = "." & strFileNameOrExt
        End If

        Dim strExt As String = "." & SwFile.FileSpecFileExt(strFileNameOrExt).ToLower

        ' The cache is checked before the shell, so the preset ".stexp" name takes precedence over
        ' any system name.
        If dictFileExtToTypeName.ContainsKey(strExt) Then
            Return dictFileExtToTypeName(strExt)
        End If

        Dim fileInfo As New FileSystemImageList.Shell32.SHFILEINFO
        Call FileSystemImageList.Shell32.SHGetFileInfo(strExt, FileSystemImageList.Shell32.FILE_ATTRIBUTE_NORMAL, fileInfo, System.Runtime.InteropServices.Marshal.SizeOf(fileInfo), FileSystemImageList.Shell32.SHGFI_USEFILEATTRIBUTES Or FileSystemImageList.Shell32.SHGFI_TYPENAME)

        ' After the first shell lookup, later calls for the same type skip SHGetFileInfo.
        dictFileExtToTypeName.Add(strExt, fileInfo.szTypeName)

        Return fileInfo.szTypeName

    End Function

    Public Function GetSmallImage(ByVal strFilename As String) As Image
        Dim index As Integer = GetTheFileIconIndex(strFilename)
        If index < 0 Then
            Return Nothing
        End If

        Return Me.SmallImageList.Images(index)
    End Function

    Public Function GetLargeImage(ByVal strFilename As String) As Image
        Dim index As Integer = GetTheFileIconIndex(strFilename)
        If index < 0 Then
            Return Nothing
        End If

        Return Me.LargeImageList.Images(index)
    End Function

    ''' <summary>
    ''' Adds img under strKey to both lists so that indices stay aligned. A repeated key keeps the
    ''' first image and returns its index.
    ''' </summary>
    Public Function AddCustomSmallImage(ByVal img As Image, ByVal strKey As String) As Integer

        If Not Me.SmallImageList.Images.ContainsKey(strKey) Then
            SmallImageList.Images.Add(strKey, img)
            LargeImageList.Images.Add(strKey, img)
        End If

        Return SmallImageList.Images.IndexOfKey(strKey)

    End Function

End Class
End Namespace
