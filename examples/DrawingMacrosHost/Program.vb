' Example host for the drawing macros (007): does the part of Visio and its document macros, opening a drawing in the Visio stand-in and calling DsForDrawings35.Document_OnLoad and Document_Scan on it.
Imports Microsoft.Office.Interop
Imports Aldenor.Applications.DesignerSuite

Module Program
    Function Main(ByVal args() As String) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: DrawingMacrosHost.exe ""<drawing>"" ""<project database>"" <VsdFileId> [""<application folder>""]")
            Return 2
        End If
        Dim strAppPath As String = If(args.Length > 3, args(3), AppDomain.CurrentDomain.BaseDirectory)
        Dim visApp As New Visio.Application
        Dim visDoc As Visio.Document = visApp.Documents.Open(args(0))
        Dim objMacros As New DsForDrawings35
        Dim strError As String

        strError = objMacros.Document_OnLoad(visDoc, args(1), CInt(args(2)), strAppPath, "")
        If strError = "" Then strError = objMacros.Document_Scan(visDoc, args(1), CInt(args(2)), strAppPath, "")
        visApp.Quit()

        If strError <> "" Then
            Console.Error.WriteLine(strError)
            Return 1
        End If
        Console.WriteLine("Loaded and scanned " & args(0) & " into " & args(1))
        Return 0
    End Function
End Module
