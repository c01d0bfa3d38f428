' Example host for the drawing macros (007): does the part of Visio and its document macros, opening a drawing in the Visio stand-in and calling DsForDrawings35.Document_OnLoad and Document_Scan on it;
' with a function name, the macro's CallDs5 of that Designer Suite tool on the page's first shape (selected, as the user does), and the drawing is saved.
Imports Microsoft.Office.Interop
Imports Aldenor.Applications.DesignerSuite

Module Program
    Function Main(ByVal args() As String) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: DrawingMacrosHost.exe ""<drawing>"" ""<project database>"" <VsdFileId> [""<application folder>""] [PartProperties|SmartClone|BuildControllerShapes|CioModuleOrder|SxwModuleOrder]")
            Return 2
        End If
        Dim strAppPath As String = If(args.Length > 3, args(3), AppDomain.CurrentDomain.BaseDirectory)
        Dim visApp As New Visio.Application
        Dim visDoc As Visio.Document = visApp.Documents.Open(args(0))
        Dim objMacros As New DsForDrawings35
        Dim strError As String

        strError = objMacros.Document_OnLoad(visDoc, args(1), CInt(args(2)), strAppPath, "")
        If strError = "" AndAlso args.Length > 4 Then
            If visApp.ActivePage.Shapes.Count > 0 Then visApp.ActiveWindow.Select(visApp.ActivePage.Shapes(1), 2)
            strError = objMacros.CallDs5(visApp, args(4), args(1), CInt(args(2)), strAppPath, "", 0, "")
            If strError = "" Then visDoc.Save()
        ElseIf strError = "" Then
            strError = objMacros.Document_Scan(visDoc, args(1), CInt(args(2)), strAppPath, "")
        End If
        visApp.Quit()

        If strError <> "" Then
            Console.Error.WriteLine(strError)
            Return 1
        End If
        Console.WriteLine(If(args.Length > 4, "Ran " & args(4) & " on ", "Loaded and scanned ") & args(0) & " into " & args(1))
        Return 0
    End Function
End Module
