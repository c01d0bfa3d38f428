' Drives Visio through COM for the drawing side of the application. OpenDrawing starts a Visio
' instance, hides or maximizes it according to its flags, and opens a drawing. When opened for the
' project explorer, it first moves the application's stencil folder to the front of Visio's
' stencil paths. It then adds VBA references, an add-on and macro modules to the document and runs
' the document's after-load macro. RemoveDs2005StencilPath takes that folder out again in a
' separate hidden instance. GetSystemList reads a drawing's systems from document-sheet cells,
' then from the companion .mdb reached through CreateVsdMdbConnection and OpenVsdMdbConnection,
' and otherwise by scanning every shape.
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Types

Public Class DsVisioDrawing
    ''' <summary>
    ''' Bit flags meant to be combined with Or. OpenDrawing tests each one with And, so either
    ''' Invisible or ForPrintManager hides Visio, while ForProjectExplorer alone triggers the
    ''' window, stencil and macro setup.
    ''' </summary>
    Public Enum DsVisioOpenFlags
        None = 0
        Invisible = 1
        ForProjectExplorer = 2
        ForPrintManager = 4
    End Enum

    '-------------------------------------------------------------------------------------------
    'This starts a new instance of Visio (even if there is already an instance running)
    '-------------------------------------------------------------------------------------------
    Public Shared Function OpenDrawing(ByVal strVisioFileName As String, ByVal intOpenFlags As DsVisioOpenFlags, ByVal dsGlobals As DsGlobals) As Visio.Document
        ' strException is the only failure signal. A non-empty value at DoneWithCleanup makes the
        ' function quit Visio and return Nothing, and strTitle is the caption for that error
        ' message.
        Dim strException As String = String.Empty
        Dim strTitle As String = String.Empty

        Dim appVisio As Visio.Application = Nothing
        Dim docActive As Visio.Document = Nothing
        Try
            ' A fresh Application object is created on every call. Once a document is returned,
            ' the caller is left holding that Visio instance.
            appVisio = New Visio.Application
        Catch ex As Exception
            strException = ex.Message
            strTitle = "Unable to Start Visio"
            GoTo DoneWithCleanup
        End Try

        If (intOpenFlags And DsVisioOpenFlags.Invisible) > 0 OrElse (intOpenFlags And DsVisioOpenFlags.ForPrintManager) > 0 Then
            appVisio.Visible = False
        End If

        ' DoEvents lets pending window messages be processed before the window is maximized or the
        ' drawing is opened.
        Application.DoEvents()

        If (intOpenFlags And DsVisioOpenFlags.ForProjectExplorer) > 0 Then
            Aldenor.Windows.SwWin32.Window.Maximize(appVisio.WindowHandle32)
            Application.DoEvents()

            ' The stencil paths are reordered before Documents.Open, so the new order is already
            ' in effect when the drawing loads.
            UpdateVisioStencilPath(appVisio)
        End If

        '---Open the drawing---------------------------------------------------------------------------
        Try
            ' A failed open sets strException, so the cleanup quits this Visio instance and
            ' returns Nothing.
            docActive = appVisio.Documents.Open(strVisioFileName)
        Catch ex As Exception
            strException = ex.Message
            strTitle = "Unable to Open Visio File"
            GoTo DoneWithCleanup
        End Try

        '-------------------------------------------------------------------------------------------------------------------------------
        'Load the Aldenor References into the Macro Code without prompting the use with 'bad' References
        '-------------------------------------------------------------------------------------------------------------------------------
        If (intOpenFlags And DsVisioOpenFlags.ForProjectExplorer) > 0 Then
            Dim strProgramFilesDirectory As String = SwFile.WindowsProgramFilesDirectory
            ' This exit leaves strException empty, so the opened document is still returned,
            ' without any references, add-on or macro setup.
            If strProgramFilesDirectory = "" Then
                MessageBox.Show("Unable to determine location of Windows Program Files Directory", "Unable to Setup Visio", MessageBoxButtons.OK, MessageBoxIcon.Error)
                GoTo DoneWithCleanup
            End If

            '-----------------------------------------------------------------------------------------------------------------------
            'Set the MSO.DLL Reference
            '-----------------------------------------------------------------------------------------------------------------------
            Dim strMsoDllReference As String = String.Empty
            Dim strVisioVersion As String = appVisio.Version
            ' Chooses the Office shared-library folder that matches Visio's major version. For
            ' example, Version "11.0" gives ...\Common Files\Microsoft Shared\Office11\MSO.DLL.
            Select Case strVisioVersion
                Case "10.0"
                    strMsoDllReference = strProgramFilesDirectory & "\Common Files\Microsoft Shared\Office10\MSO.DLL"
                Case "11.0"
                    strMsoDllReference = strProgramFilesDirectory & "\Common Files\Microsoft Shared\Office11\MSO.DLL"
                Case "12.0"
                    strMsoDllReference = strProgramFilesDirectory & "\Common Files\Microsoft Shared\Office12\MSO.DLL"
            End Select
            Try
                SwVbe.UpdateReference(docActive, strMsoDllReference)
            Catch ex As Exception
                ' A message containing "programmatic access" means Visio refused access to the VBA
                ' project. The window is minimized so the instruction box is not buried under it,
                ' and maximized again afterwards. Only versions 11.0 and 12.0 get instructions.
                If InStr(ex.Message.ToLower, "programmatic access") > 0 Then
                    Aldenor.Windows.SwWin32.Window.Minimize(appVisio.WindowHandle32)
                    Select Case strVisioVersion
                        Case "11.0"
                            MessageBox.Show("Designer Suite 2005 requires an additional Macro Security setting to work properly with Visio 2003.  From Visio's 'Tools' menu, select 'Macros', then 'Security'.  In the Security dialog, click on the 'Trusted Publishers' tab and select the 'Trust Access to Visual Basic Project' box.  You will need to shut down Visio after you do this and then reload the drawing.", "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Aldenor.Windows.SwWin32.Window.Maximize(appVisio.WindowHandle32)
                        Case "12.0"
                            MessageBox.Show("Designer Suite 2005 requires an additional Macro Security setting to work properly with Visio 2007.  From Visio's 'Tools' menu, select 'Trust Center' then the 'Macros Settings' tab.  In the 'Developer Macro Settings' section, check the 'Trust Access to Visual Basic project object model' box.  You will need to shut down Visio after you do this and then reload the drawing.", "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Aldenor.Windows.SwWin32.Window.Maximize(appVisio.WindowHandle32)
                    End Select
                End If
                ' Any failure here, with or without a message, skips the rest of the setup. The
                ' open document is still returned, because strException stays empty.
                GoTo DoneWithCleanup
            End Try

            '-----------------------------------------------------------------------------------------------------------------------
            'Set the SwDsForDrawings.DLL reference
            '-----------------------------------------------------------------------------------------------------------------------
            Dim strSwDsForDrawings As String = SwFile.FileSpecWithTrailingSlash(SwFile.ApplicationPath(2)) & "Bin" & "\" & "SwDsForDrawings.tlb"
            ' The DeveloperMode switch in the ini file's misc section swaps the installed type
            ' library for a fixed development build location.
            If dsGlobals.Application.IniFile.ReadBoolean("misc", "DeveloperMode", False) Then
                strSwDsForDrawings = "C:\Aldenor\TfsSource\ClassLibraries\SwDsDrawing\bin\SwDsForDrawings.tlb"
            End If
            ' This call and the reference updates after it are not wrapped in Try, so an exception
            ' from them leaves OpenDrawing and reaches the caller with Visio still running.
            SwVbe.UpdateReference(docActive, strSwDsForDrawings)

            Dim strAdoReference As String = SwFile.FileSpecWithTrailingSlash(SwFile.WindowsProgramFilesDirectory) & "Common Files\System\Ado\msado25.tlb"
            SwVbe.UpdateReference(docActive, strAdoReference)


            Dim strScrrun As String = SwFile.FileSpecWithTrailingSlash(SwFile.WindowsSystemDirectory) & "scrrun.dll"
            SwVbe.UpdateReference(docActive, strScrrun)

            '-----------------------------------------------------------------------------------------------------------------------
            'Add the Color Resource Manager Addon
            '-----------------------------------------------------------------------------------------------------------------------
            Dim strColorAddOn As String = SwFile.FileSpecWithTrailingSlash(SwFile.ApplicationPath(2)) & "System\SetColors.exe"
            appVisio.Addons.Add(strColorAddOn)

            Dim strVbaCodeFolder As String = SwFile.ApplicationPath(2) & "Templates\Vba"
            ' Macro code loads in a fixed order. modTemplate must load before anything else runs,
            ' and modDsDrawing's result is not checked. ThisDocument's code must load before the
            ' after-load macro is called. If either checked load fails, the protected-drawing
            ' warning is shown instead.
            If SwVbe.LoadModule(docActive, "modTemplate", strVbaCodeFolder) Then
                SwVbe.LoadModule(docActive, "modDsDrawing", strVbaCodeFolder)

                If SwVbe.LoadModuleCode(docActive, "ThisDocument", strVbaCodeFolder) Then
                    dsGlobals.Application.IniFile.WriteEntry("application", "DsVersion", "3.0")
                    ' Replacing "=" with ":::" keeps the path from colliding with the ini
                    ' key=value separator, so whatever reads this entry must map it back.
                    dsGlobals.Application.IniFile.WriteEntry("temp", "CurrentDs2File", dsGlobals.Project.Ds2FileFullPath.Replace("=", ":::"))

                    Try
                        ' ExecuteLine runs the VBA statement inside the document. A failure only
                        ' warns, and the document is still returned.
                        docActive.ExecuteLine("Call DsAfterDocumentLoaded()")
                    Catch ex As Exception
                        MessageBox.Show("Designer Suite 2005 is unable to configure the menus in the Visio Drawing file.  If this problem persists, please contact Aldenor Technologies.", "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try

                Else
                    MessageBox.Show("The drawing file you have opened is 'Protected'.  Designer Suite 2005 cannot update the macro code in this drawing, so some functionality might not be available.  If this drawing was created with earlier versions of Designer Suite 2002 or Designer Suite 2000, you can (a) use the Designer Suite 2002 Tools->Update Drawings feature; (b) contact Aldenor Technologies to have it updated.", "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                MessageBox.Show("The drawing file you have opened is 'Protected'.  Designer Suite 2005 cannot update the macro code in this drawing, so some functionality might not be available.  If this drawing is based on a template file created with Designer Suite 2002, please contact Aldenor Technologies to have it updated.", "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            Try
                ' Any error from clearing the modified flag is swallowed, so this step cannot stop
                ' the document from being returned.
                docActive.Saved = True 'Not sure why, but I've got docs where the first time you open them Visio says they are modified (while macro is running re-compile, I think (no changes to drawing, though))
            Catch ex As Exception
            End Try
        End If

DoneWithCleanup:
        If strException <> "" Then
            If Not appVisio Is Nothing Then
                Try
                    ' Quit has its own Try, so a Visio instance that fails to quit still lets the
                    ' error message be shown.
                    appVisio.Quit()
                Catch ex As Exception
                End Try
            End If

            MessageBox.Show(strException, strTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return Nothing
        Else
            Return docActive
        End If
    End Function
    '-----------------------------------------------------------------------------------------------------------------------
    'Make sure the Aldenor Stencils Folder is the FIRST Stencil Path
    '-----------------------------------------------------------------------------------------------------------------------
    Private Shared Sub UpdateVisioStencilPath(ByVal visApp As Visio.Application)
        ' Rebuilds the semicolon-separated StencilPaths with this folder at the head. Other copies
        ' of the folder, compared case-insensitively, are dropped, as is any entry containing the
        ' legacy folder name tested below. For example, "D:\Shapes;<app>\Stencils" becomes
        ' "<app>\Stencils;D:\Shapes".
        Dim strAldenorStencilfolder As String = SwFile.ApplicationPath(2) & "Stencils"

        Dim strVisioStencilPaths As String = visApp.StencilPaths
        Dim strSplitStencilPaths() As String = strVisioStencilPaths.Split(";")

        '---Change the Stencil path---
        Dim arrStencilPaths As New ArrayList
        arrStencilPaths.Add(strAldenorStencilfolder)
        For Each strPath As String In strSplitStencilPaths
            If strPath.ToLower = strAldenorStencilfolder.ToLower Then
                'Skip this
            ElseIf InStr(strPath.ToLower, "designer suite 2002") > 0 Then
                'Skip this
            Else
                arrStencilPaths.Add(strPath)
            End If
        Next
        Dim strNewStencilPaths() As String = arrStencilPaths.ToArray(GetType(String))
        Dim strNewStencilPath As String = String.Join(";", strNewStencilPaths)
        ' Writing only when the joined list differs leaves Visio's stored setting untouched when
        ' the folder is already at the head and nothing was dropped.
        If strNewStencilPath <> strVisioStencilPaths Then
            visApp.StencilPaths = strNewStencilPath
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------------
    'Ugly Bug Fix:  Visio sometimes stores the stencil path to our template drawings.
    '               If that path also exists in another program and if that program's paths are saved after ours then everything's fine.
    '               However, if the other program's path is saved first then our path does not get saved.  This means that 
    '               other programs' setup routines can overwrite the Visio stencil path (save only their own paths, erasing ours).
    '               NOTE that this only occurred with the path we modified in Visio 2000 (the "Drawings" folder, not the "Templates" folder).
    '               However, if it can happen to us it can happen to others, so we do this check
    'Because of changes in Visio 2002, the stencil paths are not stored in the Template drawing file.  Therefore we do not need to look
    'at and change the Template drawing file.
    '       Jun 5, 2005: Set the StencilPaths directly to ensure they will be saved.
    '-------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function RemoveDs2005StencilPath() As String
        ' Returns an empty string when it finishes, or the exception message when Visio cannot be
        ' started. The change is made in a separate hidden instance that is quit afterwards.
        Dim strException As String = String.Empty

        Dim appVisio As Visio.Application
        Try
            appVisio = New Visio.Application
        Catch ex As Exception
            strException = ex.Message
            GoTo DoneWithoutCleanup
        End Try
        appVisio.Visible = False

        Dim strDs2005StencilFolder As String = (SwFile.ApplicationPath(2) & "Stencils").ToLower
        Dim strVisioStencilPaths As String = appVisio.StencilPaths.ToLower

        ' InStr is 1-based, hence intIndex - 1 for String.Remove. Only the first occurrence of the
        ' folder is removed.
        Dim intIndex As Integer = InStr(strVisioStencilPaths, strDs2005StencilFolder)
        If intIndex > 0 Then
            strVisioStencilPaths = strVisioStencilPaths.Remove(intIndex - 1, strDs2005StencilFolder.Length)
            ' Removing the folder leaves a stray separator. "x;b" becomes ";b" and loses the
            ' leading ';'. "a;x" becomes "a;" and loses the trailing one. "a;x;b" becomes "a;;b",
            ' which collapses to "a;b".
            If strVisioStencilPaths.StartsWith(";") Then
                strVisioStencilPaths = Mid(strVisioStencilPaths, 2)
            ElseIf strVisioStencilPaths.EndsWith(";") Then
                strVisioStencilPaths = Left(strVisioStencilPaths, strVisioStencilPaths.Length - 1)
            Else
                strVisioStencilPaths = strVisioStencilPaths.Replace(";;", ";")
            End If

            ' The status window appears only when a change will be written. Its abort button and
            ' progress bar are hidden because this step offers neither.
            Dim objStatus As New frmStatus2
            objStatus.StatusTitle = "Designer Suite 2005"
            objStatus.StatusHeading = "Restoring Visio Stencil Path"
            objStatus.StatusText = "This will take a few moments..." & vbNewLine & "If you are not using Visio with any other applications, you can avoid this step by changing the 'Reset Visio Stencil Path on Exit' value in the Tools->Options dialog"
            objStatus.cmdAbort.Visible = False
            objStatus.pbStatus.Visible = False
            objStatus.Show()
            'Keeps the status box off the drawing window
            objStatus.Location = New System.Drawing.Point(objStatus.Location.X, 2)
            ' DoEvents paints the status window before the StencilPaths assignment, which blocks.
            Application.DoEvents()

            '----Update the Stencil Box----
            appVisio.StencilPaths = strVisioStencilPaths
            objStatus.Dispose()
        End If

        appVisio.Quit()
        appVisio = Nothing

DoneWithoutCleanup:
        Return strException
    End Function

    '----------------------------------------------------------------------------------------------
    '  This function opens a connection to the MS Access VSD.MDB database associated
    '  with the passed in drawing.  If no connection can be opened, it creates a 
    '  blank database and opens a connection to that database.  You should probably
    '  call OpenVsdMdbConnection() instead of this function.
    '----------------------------------------------------------------------------------------------
    Public Shared Function CreateVsdMdbConnection(ByVal strVisioFileName As String) As SwDbConnection
        ' Only configures the connection: the drawing path passed through FileSpecWithoutExt with
        ' ".mdb" appended, plus login details and a workgroup file from the application's db
        ' folder. Nothing is opened here.
        Dim strVsdMdbFileName As String = SwFile.FileSpecWithoutExt(strVisioFileName) & ".mdb"
        Dim objVsdMdbConnection As New SwDbConnection(strVsdMdbFileName)
        objVsdMdbConnection.UserID = "<USER_ID>"
        objVsdMdbConnection.Password = "<PASSWORD>"
        objVsdMdbConnection.MdwFile = SwFile.ApplicationPath(2) & "\db\Ics.mdw"

        Return objVsdMdbConnection
    End Function

    '----------------------------------------------------------------------------------------------
    ' This function opens the .mdb file associated with the drawing, creating one if necessary,
    ' and returns a SwDbCommand object that is pointing at the SwDbConnection object.
    '----------------------------------------------------------------------------------------------
    Public Shared Function OpenVsdMdbConnection(ByVal strVisioFileName As String, ByRef strError As String) As SwDbCommand
        Dim objVsdMdbConnection As SwDbConnection = CreateVsdMdbConnection(strVisioFileName)

        ' The command comes from SwDbConnection.Open, which also fills strError. GetSystemList
        ' treats a Nothing result as failure and closes cmd.Connection when it is done.
        Return objVsdMdbConnection.Open(strError)
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------------------
    'Get  the List of Systems in the Document
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function GetSystemList(ByVal visDoc As Visio.Document, ByRef strError As String) As DataTable
        ' Three sources are tried in turn: system rows on the document sheet when
        ' Prop.SystemTableRowCount exists, otherwise tblSystems in the drawing's .mdb, otherwise a
        ' scan of the shapes.
        Dim tblSystems As New DataTable
        Dim objSheet As New DsShape(visDoc.DocumentSheet)
        Dim intRowCount As Integer

        If Not objSheet.CellExists("Prop.SystemTableRowCount") Then
            Dim cmdVsd As SwDbCommand = Nothing
            Dim strVsdMdbFileName As String = SwFile.FileSpecWithoutExt(visDoc.FullName) & ".mdb"
            If SwFile.FileExists(strVsdMdbFileName) Then
                ' The name passed in already ends in .mdb, and CreateVsdMdbConnection derives its
                ' .mdb name from it again.
                cmdVsd = DsVisioDrawing.OpenVsdMdbConnection(strVsdMdbFileName, strError)
                If cmdVsd Is Nothing Then
                    GoTo DoneWithCleanup
                End If

                Dim strSQL As String = "SELECT * FROM tblSystems ORDER BY strSystem"
                tblSystems = cmdVsd.ExecuteDataTable(strSQL, "Systems", strError)
                If tblSystems Is Nothing Then
                    GoTo DoneWithCleanup
                End If
            Else
                Return GetSystemListByScanningDrawing(visDoc)
            End If

' Reached on success or on a failed open or query. The connection is closed if one exists, and a
' query that returned Nothing is replaced by an empty strSystem/intTypical table. A failed open
' instead returns the column-less table created at the start, and strError keeps the reason.
DoneWithCleanup:
            If Not cmdVsd Is Nothing Then
                cmdVsd.Connection.Close()
            End If
            cmdVsd = Nothing

            If tblSystems Is Nothing Then
                tblSystems = New DataTable
                tblSystems.Columns.Add(New DataColumn("strSystem", GetType(String)))
                tblSystems.Columns.Add(New DataColumn("intTypical", GetType(Integer)))
            End If

            Return tblSystems
        Else
            'this is the code used starting with 2007
            tblSystems = New DataTable
            tblSystems.Columns.Add(New DataColumn("strSystem", GetType(String)))
            tblSystems.Columns.Add(New DataColumn("intTypical", GetType(Integer)))

            ' Each row cell holds "system`typical", split on the backtick (Chr(96)). For example,
            ' "Boiler`2" becomes the row ("Boiler", 2). Blank cells are skipped, rows are sorted
            ' as whole strings before splitting, and values without a backtick are dropped.
            intRowCount = objSheet.GetCellIntegerValue("Prop.SystemTableRowCount")
            Dim arrList As New ArrayList
            For intLoop As Integer = 1 To intRowCount
                Dim strSystem As String = objSheet.GetCellStringValue("Prop.SystemTableRow" & intLoop)
                If strSystem <> "" Then
                    arrList.Add(strSystem)
                End If
            Next
            arrList.Sort()

            For Each strValue As String In arrList
                Dim arrValues() As String = strValue.Split(Chr(96))
                If UBound(arrValues) >= 1 Then
                    tblSystems.Rows.Add(arrValues(0), SwInteger.Parse(arrValues(1), 0, ""))
                End If
            Next
            GC.Collect()

            Return tblSystems
        End If
    End Function
    '----------------------------------------------------------------------------------------------------------
    'if no MDB table, scan drawing for automation blocks  (Categories: PLC HMI)
    '----------------------------------------------------------------------------------------------------------
    Public Shared Function GetSystemListByScanningDrawing(ByVal visDoc As Visio.Document) As DataTable
        ' Pages and shapes are 1-based COM collections, and only each page's top-level shapes are
        ' visited. A Prop.P14 cell contributes its value, and a Prop.S99 cell contributes its
        ' value plus " Software", both added through SwArrayList.AddUnique.
        Dim arrList As New ArrayList
        For intLoopPage As Integer = 1 To visDoc.Pages.Count
            Dim pageDrawing As Visio.Page = visDoc.Pages.Item(intLoopPage)
            For intLoopShapes As Integer = 1 To pageDrawing.Shapes.Count
                Dim objShape As New DsShape(pageDrawing.Shapes.Item(intLoopShapes))
                If objShape.CellExists("Prop.P14") Then
                    SwArrayList.AddUnique(arrList, objShape.GetCellStringValue("Prop.P14"), -1)
                End If
                If objShape.CellExists("Prop.S99") Then
                    SwArrayList.AddUnique(arrList, objShape.GetCellStringValue("Prop.S99") & " Software", -1)
                End If
            Next
        Next
        Dim tblSystems As New DataTable
        tblSystems.Columns.Add(New DataColumn("strSystem", GetType(String)))
        tblSystems.Columns.Add(New DataColumn("intTypical", GetType(Integer)))

        For Each strValue As String In arrList
            If strValue <> "" Then
                ' The scan has no source for a typical count, so every row gets intTypical 1.
                ' Blank values are skipped.
                tblSystems.Rows.Add(strValue, 1)
            End If
        Next

        Return tblSystems
    End Function
End Class
