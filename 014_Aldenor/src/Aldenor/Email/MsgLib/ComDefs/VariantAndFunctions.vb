' Converts between managed values and a 16-byte unmanaged VARIANT, and checks the operating system
' version. FromObject sets the type tag and the shared value slot, ToObject reads them back into a
' managed object, and Clear releases whatever the slot points to before resetting it.
Imports System.Runtime.InteropServices

Namespace Aldenor.Email.MsgLib.ComDefs
    ''' <summary>
    ''' Unmanaged VARIANT type
    ''' </summary>
    <StructLayout(LayoutKind.Explicit, Size:=16)>
    Friend Structure [Variant]
        ''' <summary>
        ''' Ptr, Byte and Long all start at offset 8 and overlay the same bytes, so writing one
        ''' changes what the others read.
        ''' </summary>
        <FieldOffset(0)> Public vt As Short
        <FieldOffset(8)> Public Ptr As IntPtr
        <FieldOffset(8)> Public [Byte] As Byte
        <FieldOffset(8)> Public [Long] As Long

        <DllImport("oleaut32.dll", EntryPoint:="VariantClear")>
        Public Shared Sub Clear(ByRef Var As [Variant])
        End Sub

        ''' <summary>
        ''' String kinds are copied into a managed String and their memory is released here.
        ''' Unlisted tags return the VarEnum tag itself rather than data.
        ''' </summary>
        Public Function ToObject() As Object
            Select Case CType(vt, VarEnum)
                Case VarEnum.VT_LPSTR
                    ToObject = Marshal.PtrToStringAnsi(Ptr)
                    Marshal.FreeCoTaskMem(Ptr)
                Case VarEnum.VT_LPWSTR
                    ToObject = Marshal.PtrToStringUni(Ptr)
                    Marshal.FreeCoTaskMem(Ptr)
                Case VarEnum.VT_FILETIME
                    ToObject = DateTime.FromFileTime([Long])
                Case VarEnum.VT_I4
                    ' Keeps only the low four bytes of the slot; e.g. a Long of &HFFFFFFFF yields
                    ' -1 on a little-endian machine.
                    ToObject = BitConverter.ToInt32(BitConverter.GetBytes([Long]), 0)
                Case VarEnum.VT_BOOL
                    ToObject = ([Byte] <> 0)
                Case VarEnum.VT_EMPTY, VarEnum.VT_NULL
                    ToObject = DBNull.Value
                Case Else
                    ToObject = CType(vt, VarEnum)
            End Select
        End Function

        ''' <summary>
        ''' Unlisted types, including Object and Error, return the default: vt of zero (VT_EMPTY)
        ''' and a zero slot.
        ''' </summary>
        Public Shared Function FromObject(ByVal Obj As Object, ByVal UnicodeStrs As Boolean) As [Variant]
            Select Case VarType(Obj)
                Case VariantType.String
                    If UnicodeStrs Then
                        FromObject.vt = VarEnum.VT_LPWSTR
                        FromObject.Ptr = Marshal.StringToHGlobalUni(CStr(Obj))
                    Else
                        FromObject.vt = VarEnum.VT_LPSTR
                        FromObject.Ptr = Marshal.StringToHGlobalAnsi(CStr(Obj))
                    End If
                Case VariantType.Date
                    FromObject.vt = VarEnum.VT_FILETIME
                    FromObject.Long = CDate(Obj).ToFileTime()
                Case VariantType.Boolean
                    FromObject.vt = VarEnum.VT_BOOL
                    FromObject.Byte = CByte(Obj)
                Case VariantType.Byte
                    FromObject.vt = VarEnum.VT_UI1
                    FromObject.Byte = CByte(Obj)
                Case VariantType.Object
                Case VariantType.Error
            End Select
        End Function

        ''' <summary>
        ''' Global-heap strings made by FromObject are freed here. Zeroing Long afterwards clears
        ''' the whole 8-byte slot.
        ''' </summary>
        Public Sub Clear()
            If ((Me.vt = VarEnum.VT_LPWSTR) OrElse (Me.vt = VarEnum.VT_LPSTR)) Then
                Marshal.FreeHGlobal(Me.Ptr)
            Else
                [Variant].Clear(Me)
            End If

            Me.vt = VarEnum.VT_EMPTY
            Me.Long = 0
        End Sub
    End Structure

    Module Functions
        Friend Function IsAtLeastW2K() As Boolean
            Dim osv As OperatingSystem = Environment.OSVersion

            ' True only for an NT-family platform with major version 5 or higher.
            If osv.Platform <> PlatformID.Win32NT Then
                Return False
            ElseIf osv.Version.Major < 5 Then
                Return False
            End If

            osv = Nothing
            Return True
        End Function
    End Module
End Namespace
