' Developer tools for the setup's install files: the form regenerates and copies the release
' notes, checks out one fixed file, opens fixed folders, and compares resource files between the
' working application tree and the setup's Install Files tree.
' btnUpdateStencilsAndControllers_Click calls UpdateFolder once per folder and filter, and joins
' the returned text into one report. A single ByRef error string is shared along that chain, and
' the first non-empty value ends the run. Files are changed only when
' optUpdateStencilsCheckoutCopy is checked; otherwise every call only reports.
Imports System.IO
Imports System.Text
Imports Aldenor.IO
Imports Aldenor.Qt
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

''' <summary>
''' Declares no fields of its own. The state it reads comes from the designer controls txtOutput,
''' optUpdateStencilsCheckoutCopy and chkIncludeTzSchemaData. Every path is a literal rooted on
''' drive C, apart from one link on drive K, so the handlers only work where that folder layout
''' exists.
''' </summary>
Public Class frmDevBuildUtilities

#Region "Public Properties"
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Follows the project's convention that an empty returned string means success. Here the
    ''' result is always empty, because the only step sets the form icon and reports nothing back.
    ''' </summary>
    Public Function Initialize() As String
        Dim strError As String = String.Empty

        VeltaLiaGlobals.SetFormIconToStudioIcon(Me)

        Return strError
    End Function
#End Region

#Region "Private Methods"
#End Region

#Region "Private Controls"
#End Region

#Region "Control Event Methods"
    ''' <summary>
    ''' Checks out one fixed file through SwTfs.CheckoutFile. The tool's captured output goes into
    ''' txtOutput and the returned error text goes to the message box.
    ''' </summary>
    Private Sub btnCheckOutIse_Click(sender As Object, e As EventArgs) Handles btnCheckOutIse.Click
        Dim strError As String = String.Empty
        Dim strOutput As String = String.Empty
        Dim strFilePath As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio InstallShield\Aldenor Studio InstallShield.ise"
        strError = SwTfs.CheckoutFile(strFilePath, strOutput)
        ' The branch holds no statements, so the steps that follow run the same way whether or not
        ' the checkout returned an error.
        If Not strError = String.Empty Then
        End If
        ' Output is shown first, then the error text is handed to ShowError, whether or not it is
        ' empty.
        txtOutput.Text = strOutput
        VeltaLiaMessageBox.ShowError(strError, "", False, "")
    End Sub

    ''' <summary>
    ''' Runs a fixed sequence of UpdateFolder calls, each pairing a working-tree folder with the
    ''' matching Install Files folder and a file filter. The combined report ends up in txtOutput.
    ''' </summary>
    Private Sub btnUpdateStencilsAndControllers_Click(sender As Object, e As EventArgs) Handles btnUpdateStencilsAndControllers.Click
        Dim strError As String = String.Empty
        Dim strBuffer As New StringBuilder
        ' Clears the previous report before the run starts, so the text box only ever shows the
        ' current run.
        txtOutput.Clear()
        ' The option is read once here and passed to every UpdateFolder call, so one run either
        ' changes files in all folders or only reports on all of them.
        Dim boolCheckoutAndUpdate As Boolean = optUpdateStencilsCheckoutCopy.Checked

        ' Do ... Loop While False runs its body exactly once. Each Exit Do jumps straight to the
        ' display code below, skipping the remaining folders but keeping everything already
        ' appended.
        Do
            Dim strDevAppDataDsStencils As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\DS Stencils\"
            Dim strInstAppDataDsStencils As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\DS Stencils\"
            ' The report text is appended before strError is tested, so the rows written for a
            ' folder that failed part-way are still shown alongside the error.
            strBuffer.Append(UpdateFolder("VSS Files", strDevAppDataDsStencils, strInstAppDataDsStencils, "*.vss", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevPfControllers As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Program Files\Controllers\"
            Dim strInstPfControllers As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Program Files\Controllers\"
            strBuffer.Append(UpdateFolder("Ctrl Xml", strDevPfControllers, strInstPfControllers, "*.xml", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevPfSsStencils As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Program Files\SS Stencils\"
            Dim strInstPfSsStencils As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Program Files\SS Stencils\"
            strBuffer.Append(UpdateFolder("SSS Files", strDevPfSsStencils, strInstPfSsStencils, "*.sss", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevPfGuides As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Program Files\Guides\"
            Dim strInstPfGuides As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Program Files\Guides\"
            strBuffer.Append(UpdateFolder("Guides", strDevPfGuides, strInstPfGuides, "*.pdf", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevPfTreeIcons As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Program Files\Graphics\Icons\Tree Icons\"
            Dim strInstPfTreeIcons As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Program Files\Graphics\Icons\Tree Icons\"
            ' Tree Icons is the only call that passes True for boolAddIfNew. New .bmp files found
            ' here can be copied and added. In every other folder a file missing from the
            ' destination is only reported as IGNORE.
            strBuffer.Append(UpdateFolder("Tree Icons", strDevPfTreeIcons, strInstPfTreeIcons, "*.bmp", boolCheckoutAndUpdate, True, strError))
            If Not strError = String.Empty Then Exit Do

            ' These paths have no trailing backslash. UpdateFolder passes the destination through
            ' SwFile.FileSpecWithTrailingSlash before adding the file name, so either form is
            ' accepted on that side.
            Dim strDevAppDataReportsDesign As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Reports\Design"
            Dim strInstAppDataReportsDesign As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Reports\Design"
            strBuffer.Append(UpdateFolder("Rep/Design", strDevAppDataReportsDesign, strInstAppDataReportsDesign, "*.xls", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevAppDataReportsEst As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Reports\Estimating"
            Dim strInstAppDataReportsEst As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Reports\Estimating"
            strBuffer.Append(UpdateFolder("Rep/Est", strDevAppDataReportsEst, strInstAppDataReportsEst, "*.xls", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevAppDataReportsAdm As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Reports\Admin"
            Dim strInstAppDataReportsAdm As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Reports\Admin"
            strBuffer.Append(UpdateFolder("Rep/Adm", strDevAppDataReportsAdm, strInstAppDataReportsAdm, "*.xls", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevAppDataReportsEng As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Reports\Engineering"
            Dim strInstAppDataReportsEng As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Reports\Engineering"
            strBuffer.Append(UpdateFolder("Rep/Eng", strDevAppDataReportsEng, strInstAppDataReportsEng, "*.xls", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevAppDataReportsSvcCtr As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Reports\Service Contracts"
            Dim strInstAppDataReportsSvcCtr As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Reports\Service Contracts"
            strBuffer.Append(UpdateFolder("Rep/Sv Cn", strDevAppDataReportsSvcCtr, strInstAppDataReportsSvcCtr, "*.doc", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevAppDataReportsSvcTkt As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Reports\Service Tasks"
            Dim strInstAppDataReportsSvcTkt As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Reports\Service Tasks"
            ' The *.* filter takes every file in the folder, whatever its extension.
            strBuffer.Append(UpdateFolder("Rep/Sv Tk", strDevAppDataReportsSvcTkt, strInstAppDataReportsSvcTkt, "*.*", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevAppDataReportsTitleBlock As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Reports\Title Pages"
            Dim strInstAppDataReportsSvcTitleBlock As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Reports\Title Pages"
            strBuffer.Append(UpdateFolder("Rep/Title", strDevAppDataReportsTitleBlock, strInstAppDataReportsSvcTitleBlock, "*.doc", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevAppDataReportsMgmt As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Reports\Management"
            Dim strInstAppDataReportsMgmt As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Reports\Management"
            strBuffer.Append(UpdateFolder("Rep/Mgmt", strDevAppDataReportsMgmt, strInstAppDataReportsMgmt, "*.*", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevAppData As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Databases"
            Dim strInstAppData As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Databases"
            ' The filter here is a literal file name rather than a wildcard pattern, so this call
            ' targets one named file. The next three calls reuse the same folder pair with other
            ' single names.
            strBuffer.Append(UpdateFolder("AppData/Db", strDevAppData, strInstAppData, "VeltaLiaPzExtProps.xml", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            strBuffer.Append(UpdateFolder("AppData/Db", strDevAppData, strInstAppData, "Estimate Comparison Fields.xls", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            strBuffer.Append(UpdateFolder("AppData/Db", strDevAppData, strInstAppData, "MF Library Properties.mdb", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            strBuffer.Append(UpdateFolder("AppData/Db", strDevAppData, strInstAppData, "DS Shape Dictionary.xls", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            ' TzSchema.data is compared, and possibly copied, only when the checkbox is ticked.
            ' Otherwise the run moves straight on to the template databases.
            If chkIncludeTzSchemaData.Checked Then
                strBuffer.Append(UpdateFolder("AppData/Db", strDevAppData, strInstAppData, "TzSchema.data", boolCheckoutAndUpdate, False, strError))
                If Not strError = String.Empty Then Exit Do
            End If

            Dim strDevPfTempDb As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Program Files\Templates\Databases\"
            Dim strInstPfTempDb As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Program Files\Templates\Databases\"
            ' The same folder pair is processed twice, once per filter (*.mdb, then *.xls),
            ' because each UpdateFolder call takes a single filter.
            strBuffer.Append(UpdateFolder("PF/Tmpl/Db", strDevPfTempDb, strInstPfTempDb, "*.mdb", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            strBuffer.Append(UpdateFolder("PF/Tmpl/Db", strDevPfTempDb, strInstPfTempDb, "*.xls", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevPfTempVba As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Program Files\Templates\Vba\"
            Dim strInstPfTempVba As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Program Files\Templates\Vba\"
            ' The VBA templates use the same two-pass pattern, first *.bas files and then *.cls
            ' files.
            strBuffer.Append(UpdateFolder("PF/Tmpl/Vba", strDevPfTempVba, strInstPfTempVba, "*.bas", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            strBuffer.Append(UpdateFolder("PF/Tmpl/Vba", strDevPfTempVba, strInstPfTempVba, "*.cls", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevPfTempVis As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Program Files\Templates\Visio\"
            Dim strInstPfTempVis As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Program Files\Templates\Visio\"
            strBuffer.Append(UpdateFolder("PF/Tmpl/Vis", strDevPfTempVis, strInstPfTempVis, "*.*", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevAppDataSchedTempaltes As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Schedule Templates"
            Dim strInstAppDataSchedTempaltes As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Schedule Templates"
            ' The top-level schedule folder is matched with *.stsch. Its Valve, Valve (Metric) and
            ' Damper subfolders are each given their own call with *.xls below.
            strBuffer.Append(UpdateFolder("Sched", strDevAppDataSchedTempaltes, strInstAppDataSchedTempaltes, "*.stsch", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevAppDataSchedValve As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Schedule Templates\Valve Schedule"
            Dim strInstAppDataSchedValve As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Schedule Templates\Valve Schedule"
            strBuffer.Append(UpdateFolder("Sched/Valve", strDevAppDataSchedValve, strInstAppDataSchedValve, "*.xls", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevAppDataSchedValveM As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Schedule Templates\Valve Schedule (Metric)"
            Dim strInstAppDataSchedValveM As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Schedule Templates\Valve Schedule (Metric)"
            strBuffer.Append(UpdateFolder("Sched/Vlv M", strDevAppDataSchedValveM, strInstAppDataSchedValveM, "*.xls", boolCheckoutAndUpdate, False, strError))
            If Not strError = String.Empty Then Exit Do

            Dim strDevAppDataSchedDamper As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Schedule Templates\Damper Schedule"
            Dim strInstAppDataSchedDamper As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Schedule Templates\Damper Schedule"
            strBuffer.Append(UpdateFolder("Sched/Damp", strDevAppDataSchedDamper, strInstAppDataSchedDamper, "*.xls", boolCheckoutAndUpdate, False, strError))
            ' This is the last step in the block, so control reaches the display code next whether
            ' or not this call set strError.
            If Not strError = String.Empty Then

            End If
        Loop While False

        ' The whole report replaces the text box contents in one assignment, after the run has
        ' finished or stopped.
        txtOutput.Text = strBuffer.ToString
        ' The error text is passed on whether or not it is empty, matching the other handlers on
        ' this form.
        VeltaLiaMessageBox.ShowError(strError, "", False, "")
    End Sub

    ''' <summary>
    ''' Lists the files in strDevAppPath that match strFileFilter and compares each one with the
    ''' file of the same name in strInstallFilesPath. It returns one fixed-width report row per
    ''' file. strError is shared with the caller: it is set by the listing, compare, copy, checkout
    ''' and add steps, and the first failure stops the loop.
    ''' </summary>
    Private Function UpdateFolder(ByVal strFolderDisplay As String, ByVal strDevAppPath As String, ByVal strInstallFilesPath As String, ByVal strFileFilter As String, ByVal boolCheckoutAndUpdate As Boolean, ByVal boolAddIfNew As Boolean, ByRef strError As String) As String
        Dim strBuffer As New StringBuilder

        Dim astrFiles As List(Of String)
        ' If listing fails, the function skips the loop and returns an empty report. strError
        ' keeps the listing error for the caller to test.
        astrFiles = SwDirectory.DirectoryGetFilesAsList(strDevAppPath, strFileFilter, strError)
        If Not strError = String.Empty Then
        Else
            For Each strFileSource As String In astrFiles
                ' Only the file name is kept, so the destination path is the destination folder
                ' plus that name. Subfolder structure from the source is not carried over.
                Dim strFile As String = SwFile.FileSpecFileName(strFileSource)
                Dim strFileDest As String = SwFile.FileSpecWithTrailingSlash(strInstallFilesPath) & strFile
                ' The destination time is read before checking that the file exists. The date
                ' column stays blank unless SwDate.IsNotEmptyDate accepts the value returned.
                Dim dtDest As DateTime = SwFile.FileGetLastWriteTime(strFileDest)
                Dim strDestLastWriteDate As String = String.Empty
                If SwDate.IsNotEmptyDate(dtDest) Then
                    strDestLastWriteDate = SwFile.FileGetLastWriteTime(strFileDest).ToString(SwDate.DateTimeFormatLocalized(False))
                End If
                ' Builds the row from folder label, file name, source time and destination time,
                ' padded to widths of 12, 50, 25 and 25 characters. The status text appended next
                ' completes the row.
                Dim strToDisplay As String = SwString.StrPadLeft(strFolderDisplay, 12, " ") & " " & SwString.StrPadLeft(strFile, 50, " ") & " " & SwString.StrPadLeft(SwFile.FileGetLastWriteTime(strFileSource).ToString(SwDate.DateTimeFormatLocalized(False)), 25, " ") & SwString.StrPadLeft(strDestLastWriteDate, 25, " ")
                strBuffer.Append(strToDisplay)
                ' Files that exist only in the source are either ignored or copied and added,
                ' depending on boolAddIfNew. Rows marked with "*" need attention; rows starting
                ' with two spaces do not.
                If SwFile.FileExists(strFileDest) = False Then
                    If boolAddIfNew = False Then
                        strBuffer.Append("  IGNORE - NOT FOUND IN DEST FOLDER" & vbNewLine)
                    Else
                        ' The "ADD NEW" row is written even when the checkout option is off. In
                        ' that case nothing is copied.
                        strBuffer.Append("* ADD NEW  - This file doesn't exist in the DEST folder" & vbNewLine)
                        If boolCheckoutAndUpdate Then
                            ' The copy comes before the add, because the add is run on the
                            ' destination path. If the copy fails, the add is skipped and the loop
                            ' stops.
                            strError = SwFile.FileCopy(strFileSource, strFileDest, True)
                            If Not strError = String.Empty Then Exit For
                            Dim strCheckoutOutput As String = String.Empty
                            strError = SwTfs.AddFileToTfs(strFileDest, strCheckoutOutput)
                            ' The add tool's output is appended before its error is tested, so a
                            ' failed add still shows what the tool printed.
                            strBuffer.Append("... " & strCheckoutOutput)
                            If Not strError = String.Empty Then Exit For
                        End If
                    End If
                Else
                    ' The binary comparison runs before the dates are looked at, and it runs for
                    ' every file present on both sides. If it fails, the whole folder stops with a
                    ' prefixed message rather than just skipping that file.
                    Dim boolContentsAreTheSame As Boolean = SwFile.BinaryFilesAreTheSame(strFileSource, strFileDest, strError)
                    If Not strError = String.Empty Then
                        strError = "Unable to binary compare files: " & strError
                        Exit For
                    End If
                    ' Source Older = -1 'Destination Older = 1 'Same Date = 0
                    Select Case SwFile.FileCompareLastWriteTime(strFileSource, strFileDest)
                        ' In this case, and in case 0 below, the code only reports. Files are
                        ' never copied here, even with the checkout option on and differing
                        ' contents. Such rows are left for manual checking.
                        Case -1
                            If boolContentsAreTheSame Then
                                strBuffer.Append("  IGNORE - Dest File is NEWER (but contents are same)" & vbNewLine)
                            Else
                                strBuffer.Append("* CHECK  - Dest File is NEWER and contents differ" & vbNewLine)
                            End If
                        Case 0
                            If boolContentsAreTheSame Then
                                strBuffer.Append("  IGNORE - Date and contents are the same" & vbNewLine)
                            Else
                                strBuffer.Append("* CHECK  - Files dates are the same BUT contents differ" & vbNewLine)
                            End If
                        ' This is the only branch that overwrites an existing destination file.
                        ' Example: source written later than destination with different bytes
                        ' gives 1 and False, so the row reads UPDATE; the copy happens only if
                        ' boolCheckoutAndUpdate is set.
                        Case 1
                            If boolContentsAreTheSame Then
                                strBuffer.Append("  IGNORE - Dest File is OLDER (but contents are same)" & vbNewLine)
                            Else
                                strBuffer.Append("* UPDATE = Dest file is OLDER" & vbNewLine)
                                If boolCheckoutAndUpdate Then
                                    Dim strCheckoutOutput As String = String.Empty
                                    ' Checkout runs before the copy, and the copy only happens if
                                    ' the checkout returned no error. Its output is appended
                                    ' before that test.
                                    strError = SwTfs.CheckoutFile(strFileDest, strCheckoutOutput)
                                    strBuffer.Append("... " & strCheckoutOutput)
                                    If Not strError = String.Empty Then Exit For
                                    ' The copy passes True for its third argument, the overwrite
                                    ' flag, so the checked-out destination file is replaced.
                                    strError = SwFile.FileCopy(strFileSource, strFileDest, True)
                                    If Not strError = String.Empty Then Exit For
                                End If
                            End If
                    End Select

                End If ' File Exists in both folders
            Next ' DirectoryGetFilesAsList
        End If ' DirectoryGetFilesAsList

        ' Returns whatever rows were built. After an Exit For this includes the row of the file
        ' that failed, and the caller appends it before reading strError.
        Return strBuffer.ToString
    End Function

    ''' <summary>
    ''' Converts the release notes document into a PDF beside it, then checks out and overwrites
    ''' that PDF in two places: the working Program Files\Guides folder and the matching Install
    ''' Files folder. Each step runs only if the previous one succeeded.
    ''' </summary>
    Private Sub btnUpdateReleaseNotes_Click(sender As Object, e As EventArgs) Handles btnUpdateReleaseNotes.Click
        Dim strError As String = String.Empty
        Dim strOutput As String = String.Empty
        ' The hourglass is switched on before the conversion starts. It is switched off again
        ' after the block on every path.
        SwForm.HourglassOn(Me)
        'C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\User Guides
        'C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Program Files\Guides
        'C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Program Files\Guides
        Dim strFolderSource As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\User Guides\"
        Dim strFileDoc As String = "Aldenor Studio - Release Notes.doc"
        Dim strFilePdf As String = "Aldenor Studio - Release Notes.pdf"
        Do
            ' The conversion reports failure through the strError argument rather than a return
            ' value, so it is tested the same way as the later calls.
            SwPdfGenerator.WordSaveToPdf(strFolderSource & strFileDoc, strFolderSource & strFilePdf, strError)
            If Not strError = String.Empty Then Exit Do 'daisy chain strErrors

            Dim strFolderPf As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Program Files\Guides\"
            ' strOutput is overwritten by each checkout, so txtOutput ends up showing the output
            ' of the last checkout that ran.
            strError = SwTfs.CheckoutFile(strFolderPf & strFilePdf, strOutput)
            If Not strError = String.Empty Then Exit Do 'daisy chain strErrors

            ' Checkout is done before the copy so that the destination copy can be overwritten. If
            ' the checkout fails, that copy does not happen.
            strError = SwFile.FileCopy(strFolderSource & strFilePdf, strFolderPf & strFilePdf, True)
            If Not strError = String.Empty Then Exit Do 'daisy chain strErrors

            Dim strFolderInstall As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Program Files\Guides\"
            strError = SwTfs.CheckoutFile(strFolderInstall & strFilePdf, strOutput)
            If Not strError = String.Empty Then Exit Do 'daisy chain strErrors

            strError = SwFile.FileCopy(strFolderSource & strFilePdf, strFolderInstall & strFilePdf, True)
            If Not strError = String.Empty Then Exit Do 'daisy chain strErrors

            ' Only reached when every step succeeded. Control then leaves the block, so
            ' HourglassOff runs a second time below, and ShowError receives the still-empty
            ' strError.
            SwForm.HourglassOff(Me, False)
            VeltaLiaMessageBox.ShowMessage("Done", False, "")
        Loop While False

        SwForm.HourglassOff(Me, False)
        ' The output is shown after the block, whether the run succeeded or failed.
        txtOutput.Text = strOutput
        VeltaLiaMessageBox.ShowError(strError, "", False, "")
    End Sub

    ''' <summary>
    ''' This handler and the next five open fixed folders in the working application tree. Each
    ''' passes a literal path to SwDirectory.OpenFolderInWindowsExplorer and checks no result.
    ''' </summary>
    Private Sub lnkWorkingAppData_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkWorkingAppData.LinkClicked
        Dim strFolder As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data"
        SwDirectory.OpenFolderInWindowsExplorer(strFolder)
    End Sub

    ''' <summary>
    ''' Opens the same DS Stencils folder that the first UpdateFolder call reads from.
    ''' </summary>
    Private Sub lnkWorkingAppDsStencils_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkWorkingAppDsStencils.LinkClicked
        Dim strFolder As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\DS Stencils"
        SwDirectory.OpenFolderInWindowsExplorer(strFolder)
    End Sub

    Private Sub lnkWorkingAppReports_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkWorkingAppReports.LinkClicked
        Dim strFolder As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Reports"
        SwDirectory.OpenFolderInWindowsExplorer(strFolder)
    End Sub

    ''' <summary>
    ''' Opens the root of the working tree's Program Files folder. The Controllers and SS Stencils
    ''' links below point at subfolders that UpdateFolder also reads from.
    ''' </summary>
    Private Sub lnkWorkingProgFiles_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkWorkingProgFiles.LinkClicked
        Dim strFolder As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Program Files"
        SwDirectory.OpenFolderInWindowsExplorer(strFolder)
    End Sub

    Private Sub lnkWorkingPfControllers_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkWorkingPfControllers.LinkClicked
        Dim strFolder As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Program Files\Controllers"
        SwDirectory.OpenFolderInWindowsExplorer(strFolder)
    End Sub

    Private Sub lnkWorkingPfSsStencils_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkWorkingPfSsStencils.LinkClicked
        Dim strFolder As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Program Files\SS Stencils"
        SwDirectory.OpenFolderInWindowsExplorer(strFolder)
    End Sub

    ''' <summary>
    ''' This handler and the next five mirror the working-tree links, opening the matching folders
    ''' under Setup\Install Files instead.
    ''' </summary>
    Private Sub lnkInstallAppData_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkInstallAppData.LinkClicked
        Dim strFolder As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data"
        SwDirectory.OpenFolderInWindowsExplorer(strFolder)
    End Sub

    ''' <summary>
    ''' This is the destination folder for the *.vss files copied by the stencil update.
    ''' </summary>
    Private Sub lnkInstallAppDsStencils_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkInstallAppDsStencils.LinkClicked
        Dim strFolder As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\DS Stencils"
        SwDirectory.OpenFolderInWindowsExplorer(strFolder)
    End Sub

    Private Sub lnkInstallAppReports_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkInstallAppReports.LinkClicked
        Dim strFolder As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Application Data\Reports"
        SwDirectory.OpenFolderInWindowsExplorer(strFolder)
    End Sub

    Private Sub lnkInstallProgFiles_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkInstallProgFiles.LinkClicked
        Dim strFolder As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Program Files"
        SwDirectory.OpenFolderInWindowsExplorer(strFolder)
    End Sub

    ''' <summary>
    ''' This is the destination folder for the controller *.xml files handled by UpdateFolder.
    ''' </summary>
    Private Sub lnkInstallPfControllers_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkInstallPfControllers.LinkClicked
        Dim strFolder As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Program Files\Controllers"
        SwDirectory.OpenFolderInWindowsExplorer(strFolder)
    End Sub

    Private Sub lnkInstallPfSsStencils_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkInstallPfSsStencils.LinkClicked
        Dim strFolder As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio Setup\Install Files\Program Files\SS Stencils"
        SwDirectory.OpenFolderInWindowsExplorer(strFolder)
    End Sub
    ''' <summary>
    ''' The only link outside the two source trees. It opens a folder on drive K, so it needs that
    ''' drive to be mapped.
    ''' </summary>
    Private Sub lnkKUsersAndAdminGuide_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkKUsersAndAdminGuide.LinkClicked
        Dim strFolder As String = "K:\Projects\Aldenor Studio\Documents\Users and Admin Guide"
        SwDirectory.OpenFolderInWindowsExplorer(strFolder)
    End Sub


#End Region


End Class
