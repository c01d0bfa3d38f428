' Workbook counterpart of the drawing entry points, offering the same kinds of calls keyed by a
' Ds2 file name instead of a project database and file id. Document_Scan,
' Document_SetPageScanTimestamp and CallDs5 return String.Empty without touching their arguments,
' which the drawing class treats as no error. The shared WithEvents fields give one workbook and
' worksheet slot for all instances.
Imports Microsoft.Office.Interop
<CLSCompliant(False)> _
Public Interface IDsForWorkbook
    Function Document_OnLoad(ByVal xlWorkBook As Excel.Workbook, ByVal strDs2FileName As String) As String
    Function Document_Scan(ByVal visDoc As Visio.Document, ByVal strDs2FileName As String, _
                     ByVal strAppPath As String, _
                     ByVal strPartsDbFileName As String) As String
    Function Document_SetPageScanTimestamp(ByVal visDoc As Visio.Document, ByVal strDs2FileName As String, _
                                           ByVal strAppPath As String, ByVal dtTimestamp As Date) As String
    'Wrapper for ds5 functions
    Function CallDs5(ByVal visApp As Visio.Application, ByVal strFunctionName As String, _
                     ByVal strDs2FileName As String, ByVal strAppPath As String, _
                     ByVal strPartsDbFileName As String) As String
End Interface

<CLSCompliant(False)> _
Public Class DsForWorkbook
    Implements IDsForWorkbook

    ''' <summary>
    ''' WithEvents lets handlers declared with Handles follow whichever workbook is assigned here;
    ''' being Shared, the slot is common to every DsForWorkbook.
    ''' </summary>
    Private Shared WithEvents mxlWorkbook As Excel.Workbook
    Private Shared WithEvents mxlWorksheet As Excel.Worksheet
    Private Shared mstrDs2FileName As String

    ''' <summary>
    ''' Cancel is ByRef, so setting it would reach Excel's own menu handling; as written, Cancel
    ''' keeps its incoming value.
    ''' </summary>
    Public Sub Worksheet_BeforeRightClick(ByVal Target As Microsoft.Office.Interop.Excel.Range, ByRef Cancel As Boolean)

    End Sub


    ''' <summary>
    ''' Returns String.Empty for every function name and argument set.
    ''' </summary>
    Function CallDs5(ByVal visApp As Microsoft.Office.Interop.Visio.Application, ByVal strFunctionName As String, _
                     ByVal strDs2FileName As String, ByVal strAppPath As String, _
                     ByVal strPartsDbFileName As String) As String Implements IDsForWorkbook.CallDs5
        ' Does not forward to VeltaLiaDsMigration, unlike the drawing version.
        Return String.Empty
    End Function

    Function Document_Scan(ByVal visDoc As Visio.Document, ByVal strDs2FileName As String, _
                           ByVal strAppPath As String, _
                           ByVal strPartsDbFileName As String) As String Implements IDsForWorkbook.Document_Scan
        ' The empty result reads as success to callers that follow the drawing class's convention.
        Return String.Empty
    End Function

    Function Document_SetPageScanTimestamp(ByVal visDoc As Visio.Document, ByVal strDs2FileName As String, _
                                           ByVal strAppPath As String, ByVal dtTimestamp As Date) As String Implements IDsForWorkbook.Document_SetPageScanTimestamp
        Return String.Empty
    End Function

    Function Document_OnLoad(ByVal xlWorkBook As Microsoft.Office.Interop.Excel.Workbook, ByVal strDs2FileName As String) As String Implements IDsForWorkbook.Document_OnLoad

    End Function

End Class
