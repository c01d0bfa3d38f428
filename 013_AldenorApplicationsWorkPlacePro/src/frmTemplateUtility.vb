' A Windows form that tracks an unsaved-changes flag and reads and writes a .Wpx XML file.
' Initialize stores the service settings and can load a starting file through OpenWpxFile, which
' calls LoadWpxFile to validate the file against a schema. SaveWpxFile writes a fixed skeleton
' document. Before New, Open, Exit or closing the form, PromptToSaveWpxIfDirty asks the user about
' saving. On Yes it runs the save menu handler with a private EventArgs subclass, so the handler
' can report a cancelled dialog or a failed save back to the pending action.
Imports Aldenor.Xml.SwXml

Partial Public Class frmTemplateUtility

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private mvarWpxFileName As String
    ''' <summary>
    ''' Cleared by Initialize, ResetUtility and a successful SaveWpxFile; PromptToSaveWpxIfDirty
    ''' asks the user only while it is True.
    ''' </summary>
    Private mvarIsDirty As Boolean
    Private mvarEmailWebServiceUrl As String
    Private mvarClaptonAccountNumber As Integer
    Private mvarClaptonMachineCode As String
    Public Property WpxFileName() As String
        Get
            Return mvarWpxFileName
        End Get
        Set(Value As String)
            mvarWpxFileName = Value
        End Set
    End Property
    Public Property IsDirty() As Boolean
        Get
            Return mvarIsDirty
        End Get
        Set(Value As Boolean)
            mvarIsDirty = Value
        End Set
    End Property
    Public Property EmailWebServiceUrl() As String
        Get
            Return mvarEmailWebServiceUrl
        End Get
        Set(Value As String)
            mvarEmailWebServiceUrl = Value
        End Set
    End Property
    Public Property ClaptonAccountNumber() As Integer
        Get
            Return mvarClaptonAccountNumber
        End Get
        Set(Value As Integer)
            mvarClaptonAccountNumber = Value
        End Set
    End Property
    Public Property ClaptonMachineCode() As String
        Get
            Return mvarClaptonMachineCode
        End Get
        Set(Value As String)
            mvarClaptonMachineCode = Value
        End Set
    End Property

    Private Sub Form_Load( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs _
        ) Handles MyBase.Load

    End Sub

    Private Sub Form_Closing( _
        ByVal sender As Object, _
        ByVal e As System.ComponentModel.CancelEventArgs _
        ) Handles MyBase.Closing

        ' Setting Cancel keeps the form open when the user picks Cancel in the save prompt or the
        ' save does not complete.
        If PromptToSaveWpxIfDirty() Then
            e.Cancel = True
        End If
    End Sub


    ' ===========================================================================
    '   Called after defaults are set but before form is displayed.
    ' ===========================================================================
    Public Function Initialize( _
        ByVal strStationAddressList() As String, _
        ByVal strWpxFileName As String, _
        ByVal boolAutoRun As Boolean, _
        ByVal strEmailWebServiceUrl As String, _
        ByVal intClaptonAccountNumber As Integer, _
        ByVal strClaptonMachineCode As String _
        ) As String


        ' These are stored before any file is loaded, so they are set even if loading fails and
        ' the method exits early.
        EmailWebServiceUrl = strEmailWebServiceUrl
        ClaptonAccountNumber = intClaptonAccountNumber
        ClaptonMachineCode = strClaptonMachineCode


        'If the initialization string is set
        If strWpxFileName <> "" Then
            ' Load the device files
            Initialize = OpenWpxFile(strWpxFileName)

            ' If an error in loading, and we are not autorunning
            If Initialize <> "" And boolAutoRun <> True Then
                ' A load error is shown only in interactive use. With autorun the message goes
                ' back to the caller silently, and execution falls through to clear IsDirty.
                MessageBox.Show(Initialize, "Unable to Load File", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If

        End If


        'No longer dirty
        IsDirty = False

        If boolAutoRun Then
        End If
    End Function


    Private Sub ResetUtility()
        IsDirty = False
    End Sub


    ''' <summary>
    ''' Returns an error message, or Nothing on success because the function ends without a Return.
    ''' VB compares Nothing as equal to "", so callers treat that as success.
    ''' </summary>
    Public Function SaveWpxFile(ByVal strWpxFileName As String) As String
        Dim w As System.IO.TextWriter

        Try
            'Try to create text file
            w = System.IO.File.CreateText(strWpxFileName)
        Catch ex As Exception
            Return "Unable to save to '" & strWpxFileName & ": " & ex.Message
        End Try

        ' Writes a fixed skeleton with an empty moduledata element. Its xmlns names the same
        ' WprFile.xsd that LoadWpxFile validates against.
        w.WriteLine("<?xml version=""1.0""?>")
        w.WriteLine("<wputilities version=""2.0"" xmlns=""WprFile.xsd"" >")

        w.WriteLine("    <moduledata module=""reportgenerator"" version=""2.0"">")
        w.WriteLine("    </moduledata>")

        w.WriteLine("</wputilities>")

        ' Close file
        w.Close()

        'No longer dirty
        IsDirty = False
    End Function

    ''' <summary>
    ''' Returns "" when the file loads and passes validation, otherwise a message naming the file.
    ''' </summary>
    Public Function LoadWpxFile(ByVal strWpxFileName As String) As String
        Dim objXmlReader As New Aldenor.Xml.SwXmlReader
        Dim strErrorMessage As String
        Dim objXmlDoc As System.Xml.XmlDocument
        Dim xmlChildElement As System.Xml.XmlElement

        ' GetCallingAssembly gives the assembly of the method that called LoadWpxFile, and the
        ' schema is looked up through it. The check below relies on strErrorMessage being filled
        ' on failure.
        objXmlDoc = objXmlReader.LoadAndValidate(strWpxFileName, "WprFile.xsd", System.Reflection.Assembly.GetCallingAssembly(), strErrorMessage)

        ' If error was generated, inform the user
        If strErrorMessage <> "" Then
            Return "Unable to load '" & strWpxFileName & "': " & strErrorMessage
        End If

        ' Find the moduledata element for this module
        xmlChildElement = FindChildElementByName(objXmlDoc.DocumentElement, "moduledata", False)

        Return strErrorMessage
    End Function

    Private Sub mnuFile_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile.Popup

    End Sub

    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        If PromptToSaveWpxIfDirty() Then
            Exit Sub
        End If

        'Clear existing stuff
        ResetUtility()

    End Sub


    ''' <summary>
    ''' Passes LoadWpxFile's message through unchanged; empty means the load succeeded.
    ''' </summary>
    Private Function OpenWpxFile(ByVal strWpxFileName As String) As String
        ' Load the file to a string
        OpenWpxFile = LoadWpxFile(strWpxFileName)

        If OpenWpxFile <> "" Then
        End If

    End Function

    Private Sub mnuFileOpenWpx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenWpx.Click
        Dim ofdFileOpen As New OpenFileDialog()
        Dim strError As String

        If PromptToSaveWpxIfDirty() Then
            Exit Sub
        End If

        ' Clear existing stuff
        ResetUtility()

        ' Initialize file dialog
        ofdFileOpen.FileName = WpxFileName
        ' The filter string is "description|pattern", so the dialog lists only *.Wpx files.
        ofdFileOpen.Title = "Open " & gOemEdition.ApplicationTitle & " File"
        ofdFileOpen.Filter = gOemEdition.ApplicationTitle & " File (*.Wpx)|*.Wpx"

        ' See if the user wants to open
        If ofdFileOpen.ShowDialog() = System.Windows.Forms.DialogResult.OK Then strError = OpenWpxFile(ofdFileOpen.FileName)

        ' If an error was generated, inform the user and exit
        If strError <> "" Then MessageBox.Show(strError, "Unable to Load File", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    ''' <summary>
    ''' Returns True when the caller should abort its action: the user chose Cancel, or chose Yes
    ''' and the save was cancelled or failed. If nothing is dirty or the user chose No, it returns
    ''' False.
    ''' </summary>
    Private Function PromptToSaveWpxIfDirty() As Boolean
        Dim intDialogResult As DialogResult
        If IsDirty Then
            intDialogResult = MessageBox.Show("Do you want to save your changes?", "Save Changes?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Select Case intDialogResult
                Case DialogResult.Yes
                    Dim eventArgs As New FileSaveWpxEventArgs()
                    ' The event args object carries the outcome back. The handler sets
                    ' WasCancelled if its dialog is dismissed or SaveWpxFile reports an error.
                    mnuFileSaveWpx_Click(Me, eventArgs)
                    Return eventArgs.WasCancelled
                Case DialogResult.No
                    Return False
                Case DialogResult.Cancel
                    Return True
            End Select
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Called both from the menu, with plain EventArgs, and from PromptToSaveWpxIfDirty with
    ''' FileSaveWpxEventArgs. Only the second kind receives a cancellation result.
    ''' </summary>
    Private Sub mnuFileSaveWpx_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveWpx.Click
        Dim sfdFileSave As New SaveFileDialog()
        Dim strError As String

        ' Initialize file dialog
        sfdFileSave.Filter = gOemEdition.ApplicationTitle & " File (*.Wpx)|*.Wpx"
        sfdFileSave.Title = "Save " & gOemEdition.ApplicationTitle & " File"

        ' See if the user wants to save
        If sfdFileSave.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            strError = SaveWpxFile(sfdFileSave.FileName)

            ' If no error was generated, remember the file name
            If strError = "" Then
                ' Remembered so the next Open dialog starts with this name.
                WpxFileName = sfdFileSave.FileName
            End If
        ElseIf e.GetType() Is GetType(FileSaveWpxEventArgs) Then
            ' A dismissed save dialog counts as a cancel, so the prompting action stops instead of
            ' discarding changes.
            CType(e, FileSaveWpxEventArgs).WasCancelled = True
        End If

        ' If no error was generated, return
        If strError = "" Then Exit Sub

        ' An error was issued, so inform the user and return
        MessageBox.Show(strError, "Unable to Save File", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' A failed save also aborts the pending New, Open, Exit or close.
        If e.GetType() Is GetType(FileSaveWpxEventArgs) Then
            CType(e, FileSaveWpxEventArgs).WasCancelled = True
        End If
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        If PromptToSaveWpxIfDirty() Then
            Exit Sub
        End If

        ' Close form
        Close()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub

    ''' <summary>
    ''' Exists only so mnuFileSaveWpx_Click can report back to PromptToSaveWpxIfDirty through its
    ''' EventArgs parameter.
    ''' </summary>
    Private Class FileSaveWpxEventArgs
        Inherits System.EventArgs
        Public WasCancelled As Boolean
    End Class
End Class
