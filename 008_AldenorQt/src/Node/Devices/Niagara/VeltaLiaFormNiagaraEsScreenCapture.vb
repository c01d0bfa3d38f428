' Captures screenshots of each screen in the device's screen container by driving an Internet
' Explorer window. Initialize fills the URL list and hooks project events, and Login opens the
' browser. Capture then visits each screen's page (all of them, or only the selected ones), waits
' for loading, and copies the pixels of the page's "applet" object into a bitmap saved to that
' screen's managed file. The ie field is shared state: Login must run before Capture, and OnQuit
' clears it so the loop can notice the browser was closed. The capture button becomes Cancel while
' running, and Abort carries that click into the loop.
Imports Aldenor.Application.Objects
Imports Aldenor.Data.Objects
Imports Aldenor.Qt.Node.Screens
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Devices.Generic
Imports Aldenor.Qt.UI.Application

Namespace Node.Devices.Niagara
Public Class VeltaLiaFormNiagaraEsScreenCapture
#Region "Instance Variables"
    ''' <summary>
    ''' Supplies the URLs and the screen container; set only through Initialize.
    ''' </summary>
    Private mvarNiagaraDeviceNode As VeltaLiaNiagaraDeviceNode
    ''' <summary>
    ''' Set by a second click on the capture button, which DoEvents lets run mid-loop; the loop
    ''' checks it only after each page's pause, so a cancel takes effect between screens.
    ''' </summary>
    Private mvarAbort As Boolean
    Private DocumentLoaded As Boolean
    ''' <summary>
    ''' Declared WithEvents so OnQuit can clear it; it is Nothing until Login succeeds and again
    ''' after the user closes the browser.
    ''' </summary>
    Private WithEvents ie As SHDocVw.InternetExplorer
    Private procIE As Process
#End Region

#Region "Properties"
    Public Property Abort() As Boolean
        Get
            Abort = mvarAbort
        End Get
        Set(ByVal value As Boolean)
            mvarAbort = value
        End Set
    End Property
    Public Property NiagaraDeviceNode() As VeltaLiaNiagaraDeviceNode
        Get
            NiagaraDeviceNode = mvarNiagaraDeviceNode
        End Get
        Set(ByVal value As VeltaLiaNiagaraDeviceNode)
            mvarNiagaraDeviceNode = value
        End Set
    End Property
#End Region

#Region "Initialize Form"
    ''' <summary>
    ''' The private URL is added before the public one and empty URLs are skipped, so index 0
    ''' selects the private URL when there is one.
    ''' </summary>
    Public Sub Initialize(ByVal qtNiagara As VeltaLiaNiagaraDeviceNode)
        NiagaraDeviceNode = qtNiagara
        cbxUrl.Items.Clear()
        If qtNiagara.PrivateUrl <> String.Empty Then
            cbxUrl.Items.Add(qtNiagara.PrivateUrl)
        End If
        If qtNiagara.PublicUrl <> String.Empty Then
            cbxUrl.Items.Add(qtNiagara.PublicUrl)
        End If
        If cbxUrl.Items.Count > 0 Then
            cbxUrl.SelectedIndex = 0
        End If
        Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        ' These handlers keep the form reachable from the studio form until FormClosed removes
        ' them.
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
    End Sub
#End Region


    ''' <summary>
    ''' Closing the form here also runs FormClosed, which unhooks both handlers.
    ''' </summary>
    Private Sub StudioForm_ProjectClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Me.Close()
    End Sub

    Private Sub StudioForm_ProjectClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)

    End Sub

    Private Sub VeltaLiaFormNiagaraEsScreenCapture_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, AddressOf StudioForm_ProjectClosing
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, AddressOf StudioForm_ProjectClosed
    End Sub


    Private Sub frmEsScreenSnapper_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = 0
    End Sub

    ''' <summary>
    ''' Uses the combo text, which may be typed in rather than picked. If IE cannot be created, the
    ''' capture button is left as it was.
    ''' </summary>
    Private Sub btnLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogin.Click
        ' Create an instance of Internet Explorer
        Dim strUrl As String = "http://" & cbxUrl.Text

        Try
            ie = New SHDocVw.InternetExplorer
        Catch ex As Exception
            VeltaLiaMessageBox.ShowError("Unable to start Internet Explorer: " & ex.Message)
            Exit Sub
        End Try

        ie.Navigate(strUrl)

        ' Display the application's window.

        ie.Visible = True
        btnCaptureScreens.Enabled = True

    End Sub

    ''' <summary>
    ''' Clearing the field stops NavigateTo from navigating and makes the capture loop report that
    ''' the browser was closed.
    ''' </summary>
    Private Sub ie_OnQuit() Handles ie.OnQuit
        ie = Nothing
        btnCaptureScreens.Enabled = False
    End Sub

    ''' <summary>
    ''' DoEvents repaints the URL and status before the navigation blocks. If the browser is gone,
    ''' it returns silently and the caller's Nothing check handles it.
    ''' </summary>
    Private Sub NavigateTo(ByVal strUrl As String)
        txtWebBrowserUrl.Text = Aldenor.IO.SwFile.FileSpecFitControlWidth(strUrl, Me.txtWebBrowserUrl, "", -1)
        txtWebBrowserStatus.Text = "Loading..."
        DocumentLoaded = False
        System.Windows.Forms.Application.DoEvents()
        If ie Is Nothing Then Exit Sub
        ie.Navigate(strUrl)
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub btnCaptureScreens_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCaptureScreens.Click
        Dim cScreenContainer As VeltaLiaScreenContainerNode
        Dim strError As String = String.Empty
        Dim intNumScreens As Integer
        ' While a capture runs the button reads "Cancel", so this click only raises Abort for the
        ' handler already running.
        If btnCaptureScreens.Text = "Cancel" Then
            Me.Abort = True
            Exit Sub
        End If
        Me.Abort = False
        cScreenContainer = Me.NiagaraDeviceNode.GetScreenContainer
        If cScreenContainer Is Nothing Then
            strError = "There is no Screen Container for this Niagara Device"
        Else
            ' If Login was never clicked, ie is Nothing and setting FullScreen throws, which is
            ' reported as a prompt to log in.
            Try
                ie.FullScreen = True
                Aldenor.Windows.SwWin32.Window.BringToFront(ie.HWND)
            Catch ex As Exception
                VeltaLiaMessageBox.ShowWarning("Please click the Login button to open Internet Explorer to capture the screens.")
                btnCaptureScreens.Enabled = False
                Exit Sub
            End Try
            ' Drives both the progress bar maximum and the success message; with 10 children, 3
            ' selected and the selected option checked, it ends at 3.
            intNumScreens = cScreenContainer.GetChildScreens.Count
            If optScreensSelected.Checked Then
                intNumScreens = 0
                For Each s As VeltaLiaScreenNode In cScreenContainer.GetChildScreens
                    If s.Selected.Value Then intNumScreens += 1
                Next
            End If
            pbScreens.Value = 0
            pbScreens.Maximum = intNumScreens
            btnCaptureScreens.Text = "Cancel"
            Me.Abort = False
            For Each cScreen As VeltaLiaScreenNode In cScreenContainer.GetChildScreens
                If optScreensSelected.Checked AndAlso Not cScreen.Selected.Value Then Continue For

                Aldenor.Windows.Forms.SwProgressBar.IncrementValue(Me.pbScreens)
                Dim strUrl As String = "http://" & cbxUrl.Text & "/db" & Aldenor.Types.SwString.StrEnsurePrefix("/", cScreen.NiagaraSwid.Value)
                NavigateTo(strUrl)
                ' Polls once a second until IE is no longer busy, is closed, or the nudTimeout
                ' seconds since navigation have passed; after a timeout the screen is still
                ' captured.
                Dim dtLastChecked As Date = Now
                Do While ie IsNot Nothing AndAlso ie.Busy
                    System.Threading.Thread.Sleep(1000)
                    System.Windows.Forms.Application.DoEvents()
                    If Now > dtLastChecked.AddSeconds(CDbl(Me.nudTimeout.Value)) Then
                        Me.txtWebBrowserStatus.Text = "Timed Out"
                        Exit Do
                    End If
                Loop
                If ie Is Nothing Then
                    strError = "Internet Explorer was closed"
                    Exit For
                End If
                If Not ie.Busy Then Me.txtWebBrowserStatus.Text = "Loading Complete"
                ' The extra pause gives the page time to render before its pixels are copied; the
                ' value is whole seconds.
                System.Threading.Thread.Sleep(CInt(Me.nudPauseSeconds.Value) * 1000)
                System.Windows.Forms.Application.DoEvents()
                If Me.Abort Then
                    strError = "Screen Capture Canceled"
                    Exit For
                End If
                Dim strFileName As String = cScreen.GetManagedFileFullPath("_~Screen Capture.bmp", True)
                strError = CaptureWindow(strFileName, cScreen)
                If strError <> String.Empty Then
                    strError = "Unable to capture screen: " & strError
                    Exit For
                End If
            Next
        End If
        ' The window state, button text and Abort are reset on every exit path past the Login
        ' check.
        If ie IsNot Nothing Then ie.FullScreen = False
        btnCaptureScreens.Text = "Capture Screens"
        Me.Abort = False
        If strError <> String.Empty Then
            MessageBox.Show(strError)
        Else
            MessageBox.Show(Aldenor.Types.SwString.StrPlural("screen", intNumScreens, "s") & " captured successfully.")
        End If
    End Sub

    ''' <summary>
    ''' Copies whatever is on screen in this rectangle, in screen coordinates, into a new 32bpp
    ''' bitmap, which is why IE is made full screen and brought to front first; the caller must
    ''' dispose the result.
    ''' </summary>
    Private Function CaptureIeWindow(ByVal intOffsetLeft As Integer, ByVal intOffsetTop As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer) As Bitmap
        Dim rectangle As New Rectangle(intOffsetLeft, intOffsetTop, intWidth, intHeight)
        Dim bm As Bitmap = Nothing
        Dim gr As System.Drawing.Graphics

        ' Create the Bitmap at the correct size for the window.
        bm = New Bitmap(rectangle.Width, rectangle.Height, System.Drawing.Imaging.PixelFormat.Format32bppRgb)

        gr = Graphics.FromImage(bm)

        ' Copy the image.
        gr.CopyFromScreen(rectangle.X, rectangle.Y, 0, 0, _
            rectangle.Size, CopyPixelOperation.SourceCopy)

        ' Clean up.
        gr.Dispose()

        Return bm
    End Function

    ''' <summary>
    ''' Returns an empty string on success, or an error message. If the applet element is missing or
    ''' has the wrong type, the cast throws and the message is returned with no file written.
    ''' </summary>
    Private Function CaptureWindow(ByVal strSaveAsFileName As String, ByVal screen As VeltaLiaScreenNode) As String
        Dim strMessage As String = String.Empty
        Dim intScreenLeft As Integer = 0
        Dim intScreenTop As Integer = 0
        ' These defaults are overwritten whenever the element lookup succeeds, and are unused
        ' otherwise.
        Dim intScreenWidth As Integer = 800
        Dim intScreenHeight As Integer = 600
        Dim bmFinal As Bitmap = Nothing
        Dim doc As mshtml.HTMLDocument
        Dim divApplet As mshtml.HTMLDivElement
        Dim appletObject As mshtml.HTMLObjectElement
        Dim bmAppletObject As Bitmap
        Dim gFinal As Graphics
        Dim intHtmlHeadersHeight As Integer

        Try
            doc = CType(ie.Document, mshtml.HTMLDocument)
            divApplet = CType(doc.getElementById("applet"), mshtml.HTMLDivElement)
            appletObject = CType(divApplet.firstChild, mshtml.HTMLObjectElement)

            ' The element's offsets are added to the IE window's position to turn page coordinates
            ' into the screen coordinates that CopyFromScreen needs.
            intScreenLeft = appletObject.offsetLeft + ie.Left
            intScreenTop = appletObject.offsetTop + ie.Top
            intScreenWidth = appletObject.clientWidth
            intScreenHeight = appletObject.clientHeight


            bmAppletObject = CaptureIeWindow(intScreenLeft, intScreenTop, intScreenWidth, intScreenHeight)

            ' With zero height, the applet image fills a same-sized white 24bpp bitmap; a larger
            ' value would leave a white band of that height above it and extend the image.
            intHtmlHeadersHeight = 0

            bmFinal = Aldenor.Drawing.SwBitmap.CreateBitmap(intScreenWidth, intScreenHeight + intHtmlHeadersHeight, System.Drawing.Color.White, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            gFinal = Graphics.FromImage(bmFinal)

            gFinal.DrawImageUnscaledAndClipped(bmAppletObject, New Rectangle(0, intHtmlHeadersHeight, intScreenWidth, intScreenHeight))
            bmAppletObject.Dispose()
            gFinal.Dispose()

        Catch ex As Exception
            Return ex.Message
        End Try
        Try
            ' Save failures are reported with a prefix, and the final bitmap is disposed in either
            ' case.
            bmFinal.Save(strSaveAsFileName)
        Catch ex As Exception
            strMessage = "Unable to save image: " & ex.Message
        End Try
        bmFinal.Dispose()
        Return strMessage
    End Function

End Class
End Namespace
