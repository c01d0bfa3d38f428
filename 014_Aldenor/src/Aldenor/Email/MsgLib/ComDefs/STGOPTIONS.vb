' Fixes the 12-byte layout of the options record handed to COM structured-storage calls,
' marshalling the template path as a Unicode string pointer.
Imports System.Runtime.InteropServices

Namespace Aldenor.Email.MsgLib.ComDefs

    <StructLayout(LayoutKind.Explicit, CharSet:=CharSet.Unicode, Size:=12)>
    Friend Structure STGOPTIONS
        <FieldOffset(0)> Public usVersion As Short
        <FieldOffset(2)> Public reserved As Short
        <FieldOffset(4)> Public ulSectorSize As Integer
        <FieldOffset(8), MarshalAs(UnmanagedType.LPWStr)> Public pwcsTemplateFile As String
    End Structure
End Namespace
