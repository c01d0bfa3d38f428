Imports System.IO
Imports System.Runtime.InteropServices

Namespace Aldenor.Windows.Forms
Public Class SwForm

  ''' <summary>
  ''' When True, each hourglass change writes a timestamp line and the full stack trace to the debug
  ''' output.
  ''' </summary>
  Public Shared ShowHourglassMessagesInDebugLog As Boolean = False
  Private Shared DpiWasChecked As Boolean = False

#Region " SetAlwaysOnTop "

  Private Const SWP_NOMOVE As Integer = &H2
  Private Const SWP_NOSIZE As Integer = &H1
  Private Const HWND_TOPMOST As Integer = -1
  Private Const HWND_NOTOPMOST As Integer = -2

#End Region  ' SetAlwaysOnTop

#Region " DisableCloseButton "

  Private Const SC_CLOSE As Integer = &HF060

#End Region  ' DisableCloseButton

#Region " Methods "

#Region " DO NOT CALL "

  Private Declare Function SetWindowPos Lib "user32" _
          (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal CX As Integer, ByVal CY As Integer, ByVal wFlags As Integer) As Integer

  Private Declare Function EnableMenuItem Lib "user32" (ByVal hMenu As IntPtr, ByVal itemId As Integer, ByVal uEnable As Integer) As Boolean
  Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As IntPtr, ByVal bRevert As Boolean) As IntPtr

  Public Shared Sub DoEvents()
    System.Windows.Forms.Application.DoEvents()
  End Sub

#End Region  ' DO NOT CALL

#Region "  CenterFormInScreen  "

  Public Shared Sub CenterFormInScreen(ByVal frm As Form)
    If frm Is Nothing Then Return
    Try
      'determine in screen form is over'
      Dim sc As Screen = Nothing
      Dim sb As Rectangle
      For Each s As Screen In Screen.AllScreens
        ' The screen holding the top-left corner wins first, then any screen the form overlaps,
        ' then the primary screen.
        If s.Bounds.Contains(frm.Location) Then
          sc = s
          Exit For
        End If
      Next
      If sc Is Nothing Then
        For Each s As Screen In Screen.AllScreens
          If s.Bounds.IntersectsWith(frm.Bounds) Then
            sc = s
            Exit For
          End If
        Next
      End If
      If sc Is Nothing Then sc = Screen.PrimaryScreen
      sb = sc.Bounds
      ' CInt rounds halves to even. For example, a 1920-wide screen at Left 0 and an 801-wide form
      ' give (1119 / 2) = 559.5, which becomes 560. A form larger than the screen gets a negative
      ' offset.
      frm.Left = sb.Left + CInt((sb.Width - frm.Width) / 2)
      frm.Top = sb.Top + CInt((sb.Height - frm.Height) / 2)
    Catch ex As Exception
      'do not disrupt program flow'
    End Try
  End Sub

#End Region  ' CenterFormInScreen

#Region " CenterFormInMdiParent "

  Public Shared Sub CenterFormInMdiParent(ByVal frm As Form)
    If frm Is Nothing Then Return
    Dim frmParent As Form = frm.MdiParent 'get parent form
    If frmParent Is Nothing Then Return
    ' MDI child coordinates are relative to the parent's client area, so no screen offset is
    ' added.
    frm.Left = CInt((frmParent.ClientSize.Width - frm.Width) / 2)
    frm.Top = CInt((frmParent.ClientSize.Height - frm.Height) / 2)
  End Sub

#End Region  ' CenterFormInMdiParent

#Region " CenterFormInSize "

  Public Shared Sub CenterFormInSize(ByVal frm As Form, ByVal sz As Size)
    If frm Is Nothing Then Return  'check for existence'
    Dim frmParent As Form = frm.MdiParent 'get parent form
    If frmParent Is Nothing Then Return   'check for parent being not null'
    ' The form is moved only when it has an MdiParent, and it is centered in sz measured from the
    ' origin.
    frm.Left = CInt((sz.Width - frm.Width) / 2)
    frm.Top = CInt((sz.Height - frm.Height) / 2)
  End Sub

#End Region  ' CenterFormInSize

#Region " HourglassOn/Off "

  Private Shared Function GetStackTraceString(Optional strMessage As String = "") As String
    ' Passing True captures file and line information when debug symbols are present.
    Dim st As StackTrace = New StackTrace(True)
    Return st.ToString()
  End Function

  Public Shared Function HourglassOn(ByVal frm As Form) As Boolean

    If frm Is Nothing Then Return False

    If SwForm.ShowHourglassMessagesInDebugLog Then
      System.Diagnostics.Debug.WriteLine(String.Format("{0}{1}Hourglass ON ({2})", Now.ToString("MM/dd/yyyy HH:mm:ss.fff"), vbTab, frm.Name))
      System.Diagnostics.Debug.WriteLine(SwForm.GetStackTraceString)
    End If

    ' The return value tells whether the wait cursor was already set. Passing it back to
    ' HourglassOff as boolDontTurnHourglassOff leaves the cursor on for an outer caller that set
    ' it first.
    Dim boolWasWaiting As Boolean = (frm.Cursor Is Cursors.WaitCursor)
    Try
      frm.Cursor = Cursors.WaitCursor
    Catch ex As Exception
      'do nothing here
    End Try

    ' DoEvents lets the new cursor show before the caller's work blocks the UI thread.
    Application.DoEvents()
    Return boolWasWaiting

  End Function

  Public Shared Sub HourglassOff(ByVal frm As Form, Optional ByVal boolDontTurnHourglassOff As Boolean = False)

    If frm Is Nothing Then Return
    If boolDontTurnHourglassOff Then Return

    If SwForm.ShowHourglassMessagesInDebugLog Then
      System.Diagnostics.Debug.WriteLine(String.Format("{0}{1}Hourglass OFF ({2})", Now.ToString("MM/dd/yyyy HH:mm:ss.fff"), vbTab, frm.Name))
      System.Diagnostics.Debug.WriteLine(SwForm.GetStackTraceString)
    End If

    Try
      frm.Cursor = Cursors.Default
    Catch ex As Exception
      'do nothing here
    End Try

    Application.DoEvents()

  End Sub

  ''' <summary>
  ''' These overloads set Cursor.Current for the whole application rather than a form's Cursor
  ''' property.
  ''' </summary>
  Public Shared Sub HourglassOn()
    Cursor.Current = Cursors.WaitCursor
    Application.DoEvents()
  End Sub

  Public Shared Sub HourglassOff()
    Cursor.Current = Cursors.Default
    Application.DoEvents()
  End Sub

#End Region  ' HourglassOn/Off

#Region " SetControlName "

  Public Shared Sub SetControlName(ctrl As Control, strControlName As String)
    Try
      ' A failure to rename is ignored and the old name stays.
      ctrl.Name = strControlName
    Catch ex As Exception
      'do nothing here
    End Try
  End Sub

#End Region  ' SetControlName

#Region "  FindControlByName  "

  ''' <summary>
  ''' Finds a control in a form with a specific name 
  ''' </summary>
  ''' <param name="ctlParent">A reference to the parent control</param>
  ''' <param name="strControlName">The name of the control to locate</param>
  ''' <returns>A reference to the specific control or Nothing if the control is not found</returns>
  Public Shared Function FindControlByName(ByVal ctlParent As Control, ByVal strControlName As String, Optional ByVal boolRecurse As Boolean = False) As Control
    For Each ctlChild As System.Windows.Forms.Control In ctlParent.Controls
      ' The match ignores case. The search is depth-first, so a match inside an earlier sibling is
      ' returned before a later direct child.
      If ctlChild.Name.ToLower = strControlName.ToLower Then Return ctlChild
      If boolRecurse Then
        Dim ctlMatch As Control = FindControlByName(ctlChild, strControlName, boolRecurse)
        If ctlMatch IsNot Nothing Then Return ctlMatch
      End If
    Next
    Return Nothing
  End Function

#End Region  ' FindControlByName

#Region " FindControlByType "

  ''' <summary>
  ''' Finds the first control of a specified type on a control
  ''' </summary>
  ''' <param name="ctlParent">The root control to begin searching in</param>
  ''' <param name="tControl">The Type of control to be located</param>
  ''' <param name="boolRecurse">If set to TRUE searching will be done through all of the root control's children</param>
  ''' <returns>The first control of the type specified or null if no control found</returns>
  Public Shared Function FindControlByType(ByVal ctlParent As Control, ByVal tControl As Type, ByVal boolRecurse As Boolean) As Control
    For Each ctl As Control In ctlParent.Controls
      ' Only the exact type matches; derived types are passed over.
      If ctl.GetType Is tControl Then Return ctl
      If boolRecurse Then
        Dim ctlMatch As Control = FindControlByType(ctl, tControl, boolRecurse)
        If ctlMatch IsNot Nothing Then Return ctlMatch
      End If
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Finds the first control of a specified type on a control
  ''' </summary>
  ''' <param name="ctlParent">The root control to begin searching in</param>
  ''' <param name="boolRecurse">If set to TRUE searching will be done through all of the root control's children</param>
  ''' <returns>The first control of the type specified or null if no control found</returns>
  Public Shared Function FindControlByType(Of T As Control)(ByVal ctlParent As Control, ByVal boolRecurse As Boolean) As T
    Dim ctl As Control = SwForm.FindControlByType(ctlParent, GetType(T), boolRecurse)
    ' The match was by exact type, so the cast succeeds whenever a control was found.
    Return TryCast(ctl, T)
  End Function

#End Region  ' FindControlByType

#Region " FindControlsByType "

  Public Shared Function FindControlsByType(Of T As Control)(ByVal ctlParent As Control, ByVal boolRecurse As Boolean, Optional ByVal listControls As List(Of T) = Nothing) As List(Of T)
    If listControls Is Nothing Then
      listControls = New List(Of T)
    End If

    For Each ctl As Control In ctlParent.Controls
      ' Unlike FindControlByType, this check also uses SwType.IsSameClassOrSubclass, so every
      ' control it accepts is cast to T.
      If Aldenor.Data.SwType.IsSameClassOrSubclass(ctl, GetType(T)) Then
        listControls.Add(DirectCast(ctl, T))
      End If

      If boolRecurse Then
        ' The same list is passed down, so the results come in depth-first order. A list given by
        ' the caller is appended to, not cleared.
        FindControlsByType(Of T)(ctl, boolRecurse, listControls)
      End If
    Next

    Return listControls
  End Function

#End Region  ' FindControlsByType

#Region " FindParentForm "

  ''' <summary>
  ''' Finds the first parent form of a given Control
  ''' </summary>
  ''' <param name="ctl">The Control for which the parent form is required</param>
  ''' <returns>The first parent form located or null if not found</returns>
  Public Shared Function FindParentForm(ByVal ctl As Control) As System.Windows.Forms.Form
    ' The walk stops at the first Form or subclass of Form. If the chain has none, the result is
    ' Nothing.
    While ctl IsNot Nothing _
        AndAlso ctl.[GetType]() IsNot GetType(System.Windows.Forms.Form) _
        AndAlso ctl.[GetType]().IsSubclassOf(GetType(System.Windows.Forms.Form)) = False

      ctl = ctl.Parent

    End While
    Return DirectCast(ctl, System.Windows.Forms.Form)
  End Function

#End Region  ' FindParentForm

#Region " GetControlLocationRelativeToParentForm "

  ''' <summary>
  ''' Finds the location of the specified control relative to its highest parent form object (rather than relative to the immediate container)
  ''' </summary>
  ''' <param name="ctl">The location of a control</param>
  ''' <returns>A point object containing the x & y location</returns>
  Public Shared Function GetControlLocationRelativeToParentForm(ByVal ctl As Control) As Point
    Dim pt As Point = New Point(0, 0)
    ' The form's own Location is not added, so the result is relative to its client area. For
    ' example, a button at (10,5) in a panel at (20,30) gives (30,35).
    While ctl IsNot Nothing AndAlso ctl.[GetType]().IsSubclassOf(GetType(System.Windows.Forms.Form)) = False
      pt.X += ctl.Location.X
      pt.Y += ctl.Location.Y
      ctl = ctl.Parent
    End While
    Return pt
  End Function

#End Region  ' GetControlLocationRelativeToParentForm

#Region " GetControlLocationRelativeToSpecificParentContainer "

  ''' <summary>
  ''' Finds the X and Y location of a control relative to parent container
  ''' </summary>
  ''' <param name="ctl">The control for which the location is to be found</param>
  ''' <param name="ctrlAncestorContainer">The ancestor container to find the relative location of control</param>
  ''' <returns>A point object containing the x & y locations</returns>
  Public Shared Function GetControlLocationRelativeToSpecificParentContainer(ByVal ctl As Control, ByVal ctrlAncestorContainer As Control) As Point
    Dim pt As Point = New Point(0, 0)
    ' If ctrlAncestorContainer is not in the parent chain, offsets are summed up to the top-level
    ' control.
    While ctl IsNot Nothing AndAlso ctl IsNot ctrlAncestorContainer
      pt.X += ctl.Location.X
      pt.Y += ctl.Location.Y
      ctl = ctl.Parent
    End While
    Return pt
  End Function

#End Region  ' GetControlLocationRelativeToSpecificParentContainer

#Region " GetControlLocationRelativeToScreen "

  Public Shared Function GetControlLocationRelativeToScreen(ByVal ctl As Control) As Point
    Dim pt As Point = New Point(0, 0)
    While ctl IsNot Nothing
      pt.X += ctl.Location.X
      pt.Y += ctl.Location.Y
      ctl = ctl.Parent
    End While
    Return pt
  End Function

#End Region  ' GetControlLocationRelativeToScreen

#Region " FindMdiChildFormByType "

  Public Shared Function FindMdiChildFormByType(ByVal frmParent As Form, ByVal typeForm As Type) As Form
    For Each frm As Form In frmParent.MdiChildren
      ' Only the exact type matches, and the first match in MdiChildren order is returned.
      If frm.[GetType]() Is typeForm Then Return frm
    Next
    Return Nothing
  End Function

#End Region  ' FindMdiChildFormByType

#Region " GetAllControls "

  Public Shared Function GetAllControls(ByVal ctrlParent As Control) As List(Of Control)
    Dim listControls As New List(Of Control)
    For Each ctl As Control In ctrlParent.Controls
      listControls.Add(ctl)
      ' Parents come before their children in the list.
      If ctl.Controls.Count > 0 Then
        listControls.AddRange(GetAllControls(ctl))
      End If
    Next
    Return listControls
  End Function

#End Region  ' GetAllControls

#Region " SaveFormSettingToIniFile, LoadFormSettingFromIniFile "

  Public Shared Function SaveFormSettingToIniFile(ByVal frm As Form, ByVal iniFile As Aldenor.IO.SwIniFile, ByVal strSettingName As String, ByVal strValue As String, Optional ByVal strClassName As String = "") As String
    If strClassName = String.Empty Then
      strClassName = frm.GetType.Name
    End If
    ' The key is "Class.Setting" in the "Dialogs" section. For example, SettingsForm with "Filter"
    ' writes SettingsForm.Filter and returns "SettingsForm.".
    iniFile.WriteEntry("Dialogs", strClassName & "." & strSettingName, strValue)
    Return strClassName & "."
  End Function

  Public Shared Function LoadFormSettingFromIniFile(ByVal frm As Form, ByVal iniFile As Aldenor.IO.SwIniFile, ByVal strSettingName As String, Optional ByVal strClassName As String = "") As String
    If strClassName = String.Empty Then
      strClassName = frm.GetType.Name
    End If
    ' A missing entry returns "".
    Return iniFile.ReadEntry("Dialogs", strClassName & "." & strSettingName, "", False)
  End Function

#End Region  ' SaveFormSettingToIniFile, LoadFormSettingFromIniFile

#Region " SaveFormSizeToIniFile, LoadFormSizeFromIniFile "

  Public Shared Function SaveFormSizeToIniFile(ByVal frm As Form, ByVal iniFile As Aldenor.IO.SwIniFile, Optional ByVal strClassName As String = "") As String
    If strClassName = String.Empty Then
      strClassName = frm.GetType.Name
    End If

    Dim wstate As FormWindowState = frm.WindowState
    ' The state is stored as its enum integer: Normal is 0, Minimized 1 and Maximized 2.
    iniFile.WriteEntry("Dialogs", strClassName & ".WindowState", CInt(wstate).ToString())
    ' Width and Height are written only when the form is in its normal state, so the last normal size is
    ' kept for the next restore.
    If wstate = FormWindowState.Normal Then
      iniFile.WriteEntry("Dialogs", strClassName & ".Width", frm.Width.ToString())
      iniFile.WriteEntry("Dialogs", strClassName & ".Height", frm.Height.ToString())
    End If

    Return strClassName & "."
  End Function

  'this function should be used to center form - it handles ini file read and calls CenterFormInScreen'
  Public Shared Function LoadFormSizeFromIniFile(ByVal frm As Form, _
          ByVal iniFile As Aldenor.IO.SwIniFile,
          Optional ByVal strClassName As String = "",
          Optional ByVal boolCenterFormInScreen As Boolean = True,
          Optional ByVal intMinWidth As Integer = -1,
          Optional ByVal intMinHeight As Integer = -1) As String
    If strClassName = String.Empty Then
      strClassName = frm.GetType.Name
    End If

    ' Forms without a sizable border keep their designed size and return here, so they are not
    ' centered either.
    If frm.FormBorderStyle <> System.Windows.Forms.FormBorderStyle.Sizable AndAlso
       frm.FormBorderStyle <> System.Windows.Forms.FormBorderStyle.SizableToolWindow Then
      Return strClassName & "."
    End If

    ' A missing entry reads as Normal.
    Dim wstate As FormWindowState = CType(iniFile.ReadInteger("Dialogs", strClassName & ".WindowState", CInt(FormWindowState.Normal)), FormWindowState)

    ' A saved Minimized state skips the size restore, and the form is then centered at its current
    ' size.
    If wstate <> FormWindowState.Minimized Then
      Try
        'set to normal first - maximized state layout does not allow all controls to display'
        frm.WindowState = FormWindowState.Normal

        Dim wd As Integer = iniFile.ReadInteger("Dialogs", strClassName & ".Width", frm.Width)
        Dim ht As Integer = iniFile.ReadInteger("Dialogs", strClassName & ".Height", frm.Height)

        'adjust for minimum width and height'
        If intMinWidth <> -1 Then
          If wd < intMinWidth Then wd = intMinWidth
        End If
        If intMinHeight <> -1 Then
          If ht < intMinHeight Then ht = intMinHeight
        End If

        frm.Width = wd
        frm.Height = ht
      Catch ex As Exception
        'do nothing here
      End Try
    End If


    ' A maximized form is not centered; an MDI child is always centered in its parent, whatever
    ' boolCenterFormInScreen is.
    If wstate = FormWindowState.Maximized Then
      frm.WindowState = FormWindowState.Maximized
    ElseIf frm.MdiParent IsNot Nothing Then
      SwForm.CenterFormInMdiParent(frm)
    Else
      If boolCenterFormInScreen Then CenterFormInScreen(frm)
    End If

    Return strClassName & "."
  End Function

#End Region  ' SaveFormSizeToIniFile

#Region " SetWindowState "

  Public Shared Sub SetWindowState(ByVal frm As Form, ByVal intFormWindowState As FormWindowState)
    Try
      frm.WindowState = intFormWindowState
    Catch ex As Exception
      'can not set windowstate in design IDE'
    End Try
  End Sub

#End Region  ' SetWindowState

#Region " EnableAllControls "

  Public Shared Sub EnableAllControls(ByVal ctrlParent As Control, ByVal boolEnabled As Boolean)
    ' Only direct children are set; nested controls are not visited.
    For Each ctrl As System.Windows.Forms.Control In ctrlParent.Controls
      ctrl.Enabled = boolEnabled
    Next
  End Sub

#End Region  ' EnableAllControls

#Region " EnableAllControlsExcept "

  Public Shared Sub EnableAllControlsExcept(ByVal ctrlParent As Control, ByVal ctrlException As Control, ByVal boolEnable As Boolean)
    Dim list As New List(Of Control)
    list.Add(ctrlException)
    EnableAllControlsExcept(ctrlParent, list, boolEnable)
  End Sub

  Public Shared Sub EnableAllControlsExcept(ByVal ctrlParent As Control, ByVal listExceptions As List(Of Control), ByVal boolEnabled As Boolean)
    For Each ctrl As System.Windows.Forms.Control In ctrlParent.Controls
      ' Contains compares Control references, so only the listed instances are skipped.
      If Not listExceptions.Contains(ctrl) Then ctrl.Enabled = boolEnabled
    Next
  End Sub

#End Region  ' EnableAllControlsExcept

#Region " SetAlwaysOnTop "

  Public Shared Function SetAlwaysOnTop(ByVal frm As Form, ByVal boolAlwaysOnTop As Boolean) As String
    If frm Is Nothing Then Return String.Empty
    Try
      Dim hWnd As Integer = frm.Handle.ToInt32()
      Dim intResults As Integer
      If boolAlwaysOnTop Then
        ' With SWP_NOMOVE and SWP_NOSIZE, the zero position and size are ignored and only the
        ' z-order changes.
        intResults = SetWindowPos(hWnd, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
      Else
        intResults = SetWindowPos(hWnd, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE)
      End If
    Catch ex As Exception
      ' On failure the error text is returned; an empty string means no exception was thrown.
      Return ex.Message
    End Try

    Return String.Empty
  End Function

#End Region  ' SetAlwaysOnTop

#Region " SuspendDrawing, ResumeDrawing "

  ''' <summary>
  ''' A nested wrapper for WM_SETREDRAW; callers reach it only through SuspendDrawing and
  ''' ResumeDrawing, which skip Nothing.
  ''' </summary>
  Private Class SuspendPainting

    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Private Const WM_SETREDRAW As Int32 = 11

    Public Shared Sub SuspendDrawing(ByVal ctrl As Control)
      Try
        ' WM_SETREDRAW with 0 stops the control from repainting. Every SuspendDrawing must be
        ' matched by ResumeDrawing, or the control stays unpainted.
        SendMessage(ctrl.Handle, WM_SETREDRAW, 0, 0)
      Catch ex As Exception

      End Try
    End Sub

    Public Shared Sub ResumeDrawing(ByVal ctrl As Control)
      Try
        SendMessage(ctrl.Handle, WM_SETREDRAW, 1, 0)
        ' Turning redraw back on does not repaint by itself, so Refresh forces the paint.
        ctrl.Refresh()
      Catch ex As Exception

      End Try
    End Sub

  End Class

  Public Shared Sub SuspendDrawing(ByVal ctrl As Control)
    If ctrl Is Nothing Then Return
    SuspendPainting.SuspendDrawing(ctrl)
  End Sub


  Public Shared Sub ResumeDrawing(ByVal ctrl As Control)
    If ctrl Is Nothing Then Return
    SuspendPainting.ResumeDrawing(ctrl)
  End Sub

#End Region  ' SuspendDrawing, ResumeDrawing

#Region "   PrintPreviewForm "

#Region "   ShowPrintPreview "

  Public Shared Sub PrintPreviewForm(ByVal frm As System.Windows.Forms.Form)

    Dim mPrintBitmap As Bitmap

    'Initialize printing objects'
    Dim pd As New System.Drawing.Printing.PrintDocument
    Dim ppd As New System.Windows.Forms.PrintPreviewDialog
    Dim pdialog As New System.Windows.Forms.PrintDialog
    mPrintBitmap = Nothing

    'Create event handler'
    AddHandler pd.PrintPage,
      Sub(sender2 As Object, e2 As System.Drawing.Printing.PrintPageEventArgs)

        'Must reassign the landscape setting here - otherwise the
        'preview knows it's landscape, but the printing doesn't.'
        e2.PageSettings.Landscape = True
        Dim pageImageArea As Rectangle = e2.MarginBounds
        Dim printAspect As Double = pageImageArea.Width / pageImageArea.Height
        Dim bitmapAspect As Double = mPrintBitmap.Width / mPrintBitmap.Height

        'Set bounding rectangle for printing.'
        If printAspect < bitmapAspect Then
          pageImageArea.Height = CInt(pageImageArea.Width / bitmapAspect)
        Else
          pageImageArea.Width = CInt(pageImageArea.Height * bitmapAspect)
        End If

        'Draw bitmap onto graphics area of print document.'
        e2.Graphics.DrawImage(mPrintBitmap, pageImageArea)

      End Sub

    'Initialize bitmap'
    Dim g As Graphics = frm.CreateGraphics
    Dim w As System.Drawing.Size
    w = frm.Size
    ' Passing g only gives the bitmap the form's resolution; g is no longer needed after this.
    mPrintBitmap = New Bitmap(w.Width, w.Height, g)

    'Copy upper left portion of screen'
    Dim memoryGraphics As Graphics = Graphics.FromImage(mPrintBitmap)
    ' Pixels are copied from the screen at the form's location, so the form must be visible and
    ' uncovered, or the preview shows whatever lies on top of it.
    memoryGraphics.CopyFromScreen(frm.Location.X, frm.Location.Y, 0, 0, w)
    memoryGraphics.Dispose()
    g.Dispose()

    'Show the dialog now.'
    pd.DefaultPageSettings.Landscape = True
    ' The PrintPage handler reads mPrintBitmap when the preview renders, so the bitmap has to be
    ' filled before ShowDialog.
    ppd.Document = pd
    ppd.ShowDialog()
    ppd.Dispose()
    pd.Dispose()
    pdialog.Dispose()
    mPrintBitmap.Dispose()
  End Sub

#End Region  ' ShowPrintPreview

#End Region  '   PrintPreview

#Region " GetDpiMultiplier, CheckDpiMultiplier "

  Public Shared Function GetDpiMultiplier(frmSample As Form) As Single
    ' The Static value is kept for the life of the process. After the first call, frmSample is
    ' ignored, so a form on a screen with a different DPI still gets the first result.
    Static fltDpiMultiplier As Single = 0.0
    If fltDpiMultiplier > 0.0 Then Return fltDpiMultiplier
    Try
      Using g As System.Drawing.Graphics = frmSample.CreateGraphics()
        ' For example, 144 DPI gives 1.5 and 96 DPI gives 1.0.
        fltDpiMultiplier = g.DpiX / 96
      End Using
    Catch ex As Exception
      ' The fallback of 1.0 is also greater than zero, so it is cached like a measured value.
      fltDpiMultiplier = 1.0
    End Try
    Return fltDpiMultiplier
  End Function

#End Region  ' GetDpiMultiplier, CheckDpiMultiplier

#Region "   DisableCloseButton  "

  Public Shared Sub DisableCloseButton(ByVal frm As Form)
    ' GetSystemMenu with False returns the window's current menu instead of reverting it to the
    ' default.
    EnableMenuItem(GetSystemMenu(frm.Handle, False), SC_CLOSE, 1)
  End Sub

#End Region  '    DisableCloseButton

#Region " EnableCloseButton "

  Public Shared Sub EnableCloseButton(ByVal frm As Form)
    EnableMenuItem(GetSystemMenu(frm.Handle, False), SC_CLOSE, 0)
  End Sub

#End Region  ' EnableCloseButton

#End Region  ' Methods

End Class

#Region " SwListBoxItem "

Public Class SwListBoxItem

  Public Property ValueObject As Object
  Public Overridable Property DisplayText As String
  Public Property DataRow As DataRow

  Public mstrValueText As String = String.Empty
  Public mintValueInteger As Integer
  Public ValueType As  _
      SwListBoxItemValueType = SwListBoxItemValueType.Text

  Public Overridable Property ValueText As String
    Get
      Return mstrValueText
    End Get
    Set(ByVal value As String)
      mstrValueText = value
      ValueType = SwListBoxItemValueType.Text
    End Set
  End Property

  ''' <summary>
  ''' Each setter also changes ValueType, so the last value set decides how IsEquivalentTo compares
  ''' items.
  ''' </summary>
  Public Overridable Property ValueInteger As Integer
    Get
      Return mintValueInteger
    End Get
    Set(ByVal value As Integer)
      mintValueInteger = value
      ValueType = SwListBoxItemValueType.Integer
    End Set
  End Property

  Public Sub New(ByVal strDisplayText As String, ByVal strValueText As String)
    Me.ValueObject = Nothing
    Me.DisplayText = strDisplayText
    Me.ValueText = strValueText
    Me.ValueType = SwListBoxItemValueType.Text
  End Sub

  Public Sub New(ByVal strDisplayText As String, ByVal intValueInteger As Integer)
    Me.ValueObject = Nothing
    Me.DisplayText = strDisplayText
    Me.ValueInteger = intValueInteger
    Me.ValueType = SwListBoxItemValueType.Integer
  End Sub

  ''' <summary>
  ''' The Double is boxed into ValueObject, and IsEquivalentTo compares boxed doubles by value
  ''' through Equals.
  ''' </summary>
  Public Sub New(ByVal strDisplayText As String, dblValueDouble As Double)
    Me.ValueObject = Nothing
    Me.DisplayText = strDisplayText
    Me.ValueObject = dblValueDouble
    Me.ValueType = SwListBoxItemValueType.Object
  End Sub

  Public Sub New(ByVal dr As DataRow,
          ByVal strDisplayFieldName As String,
          ByVal strValueFieldName As String)
    ValueObject = Nothing
    DisplayText = Aldenor.Data.SwDataRow.GetStringValue(dr, strDisplayFieldName, "", "")
    ' The ValueText setter sets ValueType to Text, and DataRow does not change it. IsEquivalentTo
    ' therefore compares these items by value text, not by row.
    ValueText = Aldenor.Data.SwDataRow.GetStringValue(dr, strValueFieldName, "", "")
    DataRow = dr
  End Sub

  ' DO NOT USE - TEMP UNTIL SURE '
  Public Sub New(ByVal strDisplayText As String, objValue As Object)
    Me.ValueObject = Nothing
    Me.DisplayText = strDisplayText
    Me.ValueObject = objValue
    Me.ValueType = SwListBoxItemValueType.Object
  End Sub

  Public Sub New(ByVal strDisplayText As String, dr As DataRow)
    Me.ValueObject = Nothing
    Me.DisplayText = strDisplayText
    Me.DataRow = dr
    Me.ValueType = SwListBoxItemValueType.DataRow
  End Sub

#Region " ToString "

  ''' <summary>
  ''' A ListBox with no DisplayMember shows ToString, so this is the text the list displays.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Me.DisplayText
  End Function

#End Region  ' ToString

#Region "  IsEquivalentTo "

  Public Function IsEquivalentTo(ByVal lbi As SwListBoxItem) As Boolean

    Dim boolReturn As Boolean = False
    ' VB string comparison treats Nothing and "" as equal, so an unset DisplayText matches an
    ' empty one.
    If Me.DisplayText <> lbi.DisplayText Then Return boolReturn
    If Me.ValueType <> lbi.ValueType Then Return boolReturn

    Select Case Me.ValueType
      Case SwListBoxItemValueType.Integer
        boolReturn = (Me.ValueInteger = lbi.ValueInteger)
      Case SwListBoxItemValueType.Text
        boolReturn = (Me.ValueText = lbi.ValueText)
      Case SwListBoxItemValueType.DataRow
        ' Rows match only when they are the same instance; equal contents are not enough.
        boolReturn = (Me.DataRow Is lbi.DataRow)
      Case SwListBoxItemValueType.Object
        ' ValueObject must not be Nothing here, because Equals is called on it.
        boolReturn = (Me.ValueObject.Equals(lbi.ValueObject))
    End Select

    Return boolReturn

  End Function

#End Region  ' IsEquivalentTo

End Class

#End Region  ' SwListBoxItem

End Namespace
