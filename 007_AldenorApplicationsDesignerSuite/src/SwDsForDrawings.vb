' Entry points a Visio drawing host calls to load, scan and timestamp a drawing against its
' project database, with the database imports chosen by the Db compilation constant. Each call
' builds its own VeltaLiaDsProjectDb from a VeltaLiaDsContext made of the project database file
' name and the drawing's file id, so no database object survives between calls. Document_OnLoad is
' the only method that stores the Visio application in shared state and rebuilds
' VeltaLiaGlobals.Current; Document_Scan and Document_SetPageScanTimestamp run on whatever globals
' already exist. The three Document_ methods show any non-empty error in a message box and also
' return it, with an empty string meaning success.
#If Db = "Mssql" Then
Imports System.Data.SqlClient
#ElseIf Db = "Odbc" Then
Imports System.Data.Odbc
#End If

Imports Microsoft.Office.Interop
Imports Aldenor.IO
Imports Aldenor.Qt
Imports Aldenor.Qt.UI.Application

<CLSCompliant(False)> _
Public Interface IDsForDrawings35
    ''' <summary>
    ''' Each Document_ member is given the project database file name and the drawing's file id,
    ''' which together pick the drawing row the implementation reads or updates.
    ''' </summary>
    Function Document_OnLoad(ByVal visDoc As Visio.Document, ByVal strProjectDbFileName As String, ByVal intVsdFileId As Integer, ByVal strAppPath As String, ByVal strPartsDbFileName As String) As String
    Function Document_Scan(ByVal visDoc As Visio.Document, ByVal strProjectDbFileName As String, ByVal intVsdFileId As Integer, ByVal strAppPath As String, ByVal strPartsDbFileName As String) As String
    Function Document_SetPageScanTimestamp(ByVal strProjectDbFileName As String, ByVal intVsdFileId As Integer, ByVal dtTimestamp As Date) As String
    '
    Function CallDs5(ByVal visApp As Visio.Application, ByVal strFunctionName As String, ByVal strProjectDbFileName As String, ByVal intVsdFileId As Integer, ByVal strAppPath As String, ByVal strPartsDbFileName As String, ByVal intVeltaLiaProjectId As Integer, ByVal strVeltaLiaProjectName As String) As String
End Interface

<CLSCompliant(False)> _
Public Class DsForDrawings35
    Implements IDsForDrawings35

    'Should only have functions related to DesignerSuite, do not add for non DS functionality 

    Private Shared mvisApplication As Visio.Application
    ''' <summary>
    ''' The values are distinct bits, so Scan Or UpdateTimestamps gives 3 and each flag can still be
    ''' tested on its own.
    ''' </summary>
    Public Enum DocumentScanFlags
        Scan = 1
        UpdateTimestamps = 2
    End Enum

    ''' <summary>
    ''' Shared across all instances and set only by Document_OnLoad, so this returns Nothing until a
    ''' drawing has loaded, and afterwards the application of the most recent load.
    ''' </summary>
    Public Shared Function CurrentVisioApplication() As Visio.Application
        Return mvisApplication
    End Function

    ''' <summary>
    ''' The application path is set before VeltaLiaGlobals is rebuilt. Every load replaces
    ''' VeltaLiaGlobals.Current with a new instance, even if one already exists.
    ''' </summary>
    Function Document_OnLoad(ByVal visDoc As Visio.Document, ByVal strProjectDbFileName As String, _
                                    ByVal intVsdFileId As Integer, ByVal strAppPath As String, _
                                    ByVal strPartsDbFileName As String) As String Implements IDsForDrawings35.Document_OnLoad
        '
        Dim dtStart As Date = Now()
        Dim tdtDiff As TimeSpan
        Dim objDsContext As VeltaLiaDsContext
        Dim strError As String = String.Empty
        Dim objPrjDb As VeltaLiaDsProjectDb
        '
        '
        mvisApplication = visDoc.Application
        '
        'Set path
        '--------
        Call SwFile.ApplicationPathSet(strAppPath)
        '
        VeltaLiaGlobals.Current = New VeltaLiaGlobals
        ' The new instance is initialized before any project database object below is created.
        VeltaLiaGlobals.Current.InitializeCommon()
        '
        objDsContext = New VeltaLiaDsContext(strProjectDbFileName, intVsdFileId)
        ' The same context shape, file name plus file id, is rebuilt by the other methods, so
        ' nothing depends on an earlier load's objects.
        objPrjDb = New VeltaLiaDsProjectDb(objDsContext)
        '
        Dim objVsdTable As VeltaLiaDsProjectDbVsdFileTable = objPrjDb.LoadVsdFileTable(strError)
        'If write protected, don't run the updates
        If strError <> "" Then
        Else
            'If prometeus not update, don't run the update
            Dim objVsdFileRow As VeltaLiaDsProjectDbVsdFile
            '
            objVsdFileRow = objVsdTable.FindByVsdFileId(intVsdFileId)
            ' A missing row or a last pages scan earlier than the fixed cutoff skips the system
            ' list update and the caches; strError stays empty, so no message is shown. For
            ' example, an intVsdFileId with no row returns "".
            If objVsdFileRow Is Nothing OrElse objVsdFileRow.TSPagesLastScanned < #1/1/1980# Then
            Else
                ' The update is keyed by the row's FileID rather than the incoming id; a non-empty
                ' result skips cache initialization and is shown below.
                strError = objPrjDb.UpdateSystemListToVsd(visDoc, objVsdFileRow.FileID)
                '
                If strError <> "" Then
                Else
                    '
                    'Initialize Caches (companies, parts, partseng)
                    '----------------------------------------------
                    Pz.VeltaLiaPzCacheData.Companies.InitializeInThread(Pz.VeltaLiaPz.PzConnection(Pz.PzLocale.EN), True, 0)
                    ' Parts and PartsEng get the same English-locale connection and the same True,
                    ' 0 arguments as Companies, and all three are initialized only when the table
                    ' load and the system list update both succeeded.
                    Pz.VeltaLiaPzCacheData.Parts.InitializeInThread(Pz.VeltaLiaPz.PzConnection(Pz.PzLocale.EN), True, 0)
                    Pz.VeltaLiaPzCacheData.PartsEng.InitializeInThread(Pz.VeltaLiaPz.PzConnection(Pz.PzLocale.EN), True, 0)
                End If
            End If
        End If
        '
        tdtDiff = Now.Subtract(dtStart)
        '
        'If error, show it
        '-----------------
        If strError <> "" Then
            ' The message is shown and the same text is still returned, so callers get the error
            ' after the dialog closes.
            Call VeltaLiaMessageBox.ShowError(strError, "", False, "")
        End If
        '
        Call GC.Collect()
        '
        Return strError
        '
    End Function

    ''' <summary>
    ''' Unlike Document_OnLoad, this neither replaces VeltaLiaGlobals.Current nor stores the
    ''' document's application.
    ''' </summary>
    Function Document_Scan(ByVal visDoc As Visio.Document, ByVal strProjectDbFileName As String, _
                             ByVal intVsdFileId As Integer, ByVal strAppPath As String, _
                             ByVal strPartsDbFileName As String) As String Implements IDsForDrawings35.Document_Scan
        '
        Dim dtStart As Date = Now()
        Dim tdtDiff As TimeSpan
        Dim strError As String = String.Empty
        ' Built inline from a new context, so only the application path and existing globals carry
        ' over from an earlier load.
        Dim objPrjDb As VeltaLiaDsProjectDb
        '
        '
        'Set path
        '--------
        Call SwFile.ApplicationPathSet(strAppPath)
        '
        objPrjDb = New VeltaLiaDsProjectDb(New VeltaLiaDsContext(strProjectDbFileName, intVsdFileId))
        '
        strError = objPrjDb.ScanVisioFile(visDoc, intVsdFileId, True, -1, True)
        '
        If strError <> "" Then
        Else
        End If
        '
        Call GC.Collect()
        '
        tdtDiff = Now.Subtract(dtStart)
        '
        'If error, show it
        '-----------------
        If strError <> "" Then
            Call VeltaLiaMessageBox.ShowError(strError, "", False, "")
        End If
        ' The scan's result string is returned as is; empty means the scan reported no error.
        Return strError
        '
    End Function

    ''' <summary>
    ''' No application path is set here, and VeltaLiaGlobals is not touched.
    ''' </summary>
    Function Document_SetPageScanTimestamp(ByVal strProjectDbFileName As String, ByVal intVsdFileId As Integer, _
                                           ByVal dtTimestamp As Date) As String Implements IDsForDrawings35.Document_SetPageScanTimestamp
        '
        Dim strError As String = String.Empty
        '
        Call GC.Collect()
        '
        Dim objPrjDb As New VeltaLiaDsProjectDb(New VeltaLiaDsContext(strProjectDbFileName, intVsdFileId))
        ' When no row comes back, no timestamp is written and the method returns strError as it
        ' stands after the lookup.
        Dim objVsdFileRow As VeltaLiaDsProjectDbVsdFile = objPrjDb.FindVsdFile(intVsdFileId, strError, Nothing)

        If objVsdFileRow Is Nothing Then
        Else
            ' The timestamp passes through unchanged and is written against the row's FileID; a
            ' non-empty result is shown and returned below.
            strError = objPrjDb.UpdateVsdPageScanTimestamp(objVsdFileRow.FileID, dtTimestamp)
            If strError <> "" Then
            End If
        End If
        '
        If strError <> "" Then
            Call VeltaLiaMessageBox.ShowError(strError, "", False, "")
        End If
        '
        Call GC.Collect()
        '
        Return strError
        '
    End Function

    Function CallDs5(ByVal visApp As Visio.Application, ByVal strFunctionName As String, ByVal strProjectDbFileName As String, _
                     ByVal intVsdFileId As Integer, ByVal strAppPath As String, _
                     ByVal strPartsDbFileName As String, ByVal intVeltaLiaProjectId As Integer, ByVal strVeltaLiaProjectName As String) As String _
                     Implements IDsForDrawings35.CallDs5
        ' All arguments are forwarded unchanged and the migration's string is returned; unlike the
        ' Document_ methods, this sets no path and shows no message itself.
        Return VeltaLiaDsMigration.CallDs5(visApp, strFunctionName, _
                                     strProjectDbFileName, intVsdFileId, strAppPath, strPartsDbFileName, _
                                     intVeltaLiaProjectId, strVeltaLiaProjectName)
    End Function

End Class
