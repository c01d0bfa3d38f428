Imports System.ComponentModel
Imports System.IO
Imports System.Linq.Expressions
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Aldenor.Drawing
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

Namespace Aldenor.Data
Public Module SwObjectExtensions

  ' PInvoke declarations

  Public Const LVM_FIRST As Integer = &H1000
  ''' <summary>
  ''' LVM_FIRST + 31 is 0x101F. It returns the handle of the list view's header control, which owns
  ''' the column sort arrows.
  ''' </summary>
  Public Const LVM_GETHEADER As Integer = LVM_FIRST + 31

  Public Const HDM_FIRST As Integer = &H1200
  ''' <summary>
  ''' HDM_FIRST + 11 is 0x120B and + 12 is 0x120C. Both are sent to the header handle, not to the
  ''' list view.
  ''' </summary>
  Public Const HDM_GETITEM As Integer = HDM_FIRST + 11
  Public Const HDM_SETITEM As Integer = HDM_FIRST + 12

  ''' <summary>
  ''' The field order and types must match the native HDITEM layout, because the whole structure is
  ''' passed by reference to SendMessage. Do not reorder, remove or insert fields.
  ''' </summary>
  <StructLayout(LayoutKind.Sequential)>
  Public Structure HDITEM
    Public theMask As Mask
    Public cxy As Integer
    <MarshalAs(UnmanagedType.LPTStr)> Public pszText As String
    Public hbm As IntPtr
    Public cchTextMax As Integer
    Public fmt As Format
    Public lParam As IntPtr
    ' _WIN32_IE >= 0x0300 
    Public iImage As Integer
    Public iOrder As Integer
    ' _WIN32_IE >= 0x0500
    Public type As UInt32
    Public pvFilter As IntPtr
    ' _WIN32_WINNT >= 0x0600
    Public state As UInt32

    <Flags()>
    Public Enum Mask
      ''' <summary>
      ''' Only HDI_FORMAT is requested, so HDM_GETITEM and HDM_SETITEM read and write only fmt and
      ''' leave the other header fields as they are.
      ''' </summary>
      Format = &H4       ' HDI_FORMAT
    End Enum

    <Flags()>
    Public Enum Format
      ''' <summary>
      ''' These two bits are the header sort arrows. At most one of them should be set on a column
      ''' at a time.
      ''' </summary>
      SortDown = &H200
      SortUp = &H400
    End Enum
  End Structure

  <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)>
  Public Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As UInt32, _
  ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
  End Function

  <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)>
  Public Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As UInt32,
    ByVal wParam As IntPtr, ByRef lParam As HDITEM) As IntPtr
  End Function

  Public Enum SortOrder
    None
    Ascending
    Descending
  End Enum

#Region "UI Extension Methods"


  Public Const WM_SETREDRAW As UInt32 = &HB

  ''' <summary>
  ''' Adds a sort icon to the specified column
  ''' </summary>
  ' UI helper methods
  <Extension()>
  Public Sub SetSortIcon(ByVal listViewControl As ListView,
      ByVal columnIndex As Integer, ByVal order As SortOrder)

    ' A zero handle here means the list view has no header, and the calls below would then fail.
    Dim columnHeader = SendMessage(listViewControl.Handle, LVM_GETHEADER, _
      IntPtr.Zero, IntPtr.Zero)


    For i As Integer = 0 To listViewControl.Columns.Count - 1
      Dim columnIntPtr As New IntPtr(i)
      ' The mask is set before each GETITEM so the existing fmt bits are read back and kept. Only
      ' the arrow bits are changed.
      Dim item = New HDITEM() With {
          .theMask = HDITEM.Mask.Format
      }

      ' SendMessage returns zero when these calls fail. SetLastError lets Win32Exception pick up
      ' the error code.
      If SendMessage(columnHeader, HDM_GETITEM, columnIntPtr,
          item) = IntPtr.Zero Then Throw New Win32Exception()

      If Not order = SortOrder.None AndAlso i = columnIndex Then
        Select Case order
          Case SortOrder.Ascending
            ' Clear the opposite arrow first so the column never shows both.
            item.fmt = item.fmt And Not HDITEM.Format.SortDown
            item.fmt = item.fmt Or HDITEM.Format.SortUp
            Exit Select
          Case SortOrder.Descending
            item.fmt = item.fmt And Not HDITEM.Format.SortUp
            item.fmt = item.fmt Or HDITEM.Format.SortDown
            Exit Select
        End Select
      Else
        ' Every other column, and every column when order is None, has both arrows removed. Only
        ' one column shows an arrow at a time.
        item.fmt = item.fmt And Not HDITEM.Format.SortDown _
            And Not HDITEM.Format.SortUp
      End If

      If SendMessage(columnHeader, HDM_SETITEM, columnIntPtr, _
          item) = IntPtr.Zero Then Throw New Win32Exception()

    Next i
  End Sub


  <Extension()>
  Public Sub SuspendDrawing(ByVal this As Control)
    SwForm.SuspendDrawing(this)
  End Sub

  <Extension()>
  Public Sub ResumeDrawing(ByVal this As Control)
    SwForm.ResumeDrawing(this)
  End Sub

#End Region

  ' Type-safe retrieval of property/method names

  ''' <summary>
  ''' Allows retrieval of property names without resorting to passing in a string or
  ''' using reflection
  ''' </summary>
  <Extension()>
  Public Function GetDotNetPropertyName(Of T, P)(this As T, action As Expression(Of Func(Of T, P))) As String
    ' Only a plain member access gives a name. For x => x.Name.Length the outermost member is
    ' used, so this returns "Length". If a value-type property is boxed to match P, the body is a
    ' conversion and this returns an empty string.
    Dim expression = TryCast(action.Body, MemberExpression)
    Return If(expression Is Nothing, String.Empty, expression.Member.Name)
  End Function

  ''' <summary>
  ''' Allows retrieval of method names without resorting to passing in a string or
  ''' using reflection
  ''' </summary>
  <Extension()>
  Public Function GetMethodName(Of T)(this As T, action As Expression(Of Action(Of T))) As String
    Dim expression = TryCast(action.Body, MethodCallExpression)
    Return If(expression Is Nothing, String.Empty, expression.Method.Name)
  End Function


  ''' <summary>
  ''' Overload that allows retrieval of method names without resorting to passing in a string or
  ''' using reflection
  ''' </summary>
  <Extension()>
  Public Function GetMethodName(ByVal action As Expression(Of Action)) As String
    Dim expression = TryCast(action.Body, MethodCallExpression)
    Return If(expression Is Nothing, String.Empty, expression.Method.Name)
  End Function

  <Extension()>
  Public Function EndEditSafe(this As DataGridView) As Boolean
    Return SwDataGridView.EndEdit(this)
  End Function

  ''' <summary>
  ''' Adds an item to a generic list if it is not already present
  ''' </summary>
  <Extension()>
  Public Function AddIfAbsent(Of T)(this As List(Of T), item As T) As Boolean
    Try
      ' Uses the element type's default equality. Any exception is swallowed and reported as
      ' False, the same as "already present".
      If this.Contains(item) Then
        Return False
      Else
        this.Add(item)
        Return True
      End If

    Catch ex As Exception
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Adds a range to a generic list while checking for duplicates
  ''' </summary>
  <Extension()>
  Public Sub AddRangeIfAbsent(Of T)(this As List(Of T), collection As IEnumerable(Of T))
    Try
      ' Each item is checked against the list as it grows, so duplicates inside the collection are
      ' added only once. An exception stops the loop, and items already added stay in the list.
      For Each item In collection
        If Not this.Contains(item) Then
          this.Add(item)
        End If
      Next

    Catch ex As Exception
      Return
    End Try
  End Sub

  ''' <summary>
  ''' Caselessly compares the specified string to the member strings of the list
  ''' </summary>
  ''' <param name="list">The List</param>
  ''' <param name="strItem">The string to search for</param>
  ''' <returns>false if a string is not found in the list ignoring case</returns>
  <Extension()>
  Public Function ContainsCaseInsensitive(list As List(Of String), strItem As String) As Boolean
    Return SwList.ContainsCaseInsensitive(list, strItem)
  End Function

  ''' <summary>
  ''' Adds an item to the list if its not already present ignoring case
  ''' </summary>
  ''' <param name="list">The list</param>
  ''' <param name="strItemToAdd">The item to add</param>
  ''' <returns>True if the item was added</returns>
  <Extension>
  Public Function AddIfAbsentCaseInsensitive(list As List(Of String),
                                             strItemToAdd As String) As Boolean
    If (list Is Nothing) Then Return False

    ' A Nothing item or list entry throws here. The comparison uses current-culture lower casing.
    Dim lowerToAdd As String = strItemToAdd.ToLower
    For Each item As String In list
      ' Return false if the item was found on the list
      If (lowerToAdd = item.ToLower) Then Return False
    Next
    ' If we reached here, we didn't find the item on the list, so it's safe to add
    ' the same item with the original case.
    list.Add(strItemToAdd)
    Return True
  End Function

  ''' <summary>
  ''' Replaces characters passed as invalid chars with _ so the string can be used as
  ''' a file name. Does not look at reserved names. Also does not limit the length
  ''' of the name.
  ''' Ultimately also does not prevent things like _._._ as a file name, but that's OK
  ''' because this is Windows and it doesn't do these kinds of checks like Mac or Linux
  ''' </summary>
  <Extension()>
  Function SanitizeForFileName(this As String, Optional strSeparator As String = "_") As String
    'The _InvalidFileNameChars_ function makes the Windows-ness clear here.
    Return String.Join(strSeparator, this.Split(Path.GetInvalidFileNameChars,
                                                StringSplitOptions.RemoveEmptyEntries)).TrimEnd("."c)
  End Function

  ''' <summary>
  ''' Enocdes XML strings that can be imbedded inside what will be xml
  ''' </summary>
  <Extension>
  Public Function XmlEncode(this As String) As String
    ' The ampersand must be replaced first. Otherwise the ampersands of the entities added below
    ' would be escaped again.
    Return this.Replace("&", "&amp;").
    Replace("<", "&lt;").
    Replace(">", "&gt;").
    Replace("'", "&apos;").
    Replace("""", "&quot;")
  End Function

  ''' <summary>
  ''' Decode XML strings that can be imbedded inside what will be xml data
  ''' </summary>
  <Extension>
  Public Function XmlDecode(this As String) As String
    Return this.Replace("&lt;", "<").
      Replace("&gt;", ">").
      Replace("&apos;", "'").
      Replace("&quot;", """").
      Replace("&amp;", "&")
  End Function

  ''' <summary>
  ''' Applies the encoding multiple times. Necessary for crappy windows Aws console
  ''' </summary>
  ''' <param name="this"></param>
  ''' <returns></returns>
  ''' <remarks>Sigh, the console has a bug where it needs encoding twice?</remarks>
  <Extension>
  Public Function UrlDoubleEncode(this As String) As String
    ' Each pass escapes the percent signs of the previous one. A space becomes %20 and then %2520.
    Return Uri.EscapeDataString(Uri.EscapeDataString(this))
  End Function


  ''' <summary>
  ''' Url encodes a string
  ''' </summary>
  ''' <param name="this"></param>
  ''' <returns></returns>
  <Extension>
  Public Function UrlEncode(this As String) As String
    Return Uri.EscapeDataString(this)
  End Function

  ''' <summary>
  ''' UrlDecodes a string
  ''' </summary>
  ''' <param name="this"></param>
  ''' <returns></returns>
  <Extension>
  Public Function UrlDecode(this As String) As String
    Return Uri.UnescapeDataString(this)
  End Function

  ''' <summary>
  ''' An override of the Contains method that allows case-insensitive searches
  ''' </summary>
  ''' <returns></returns>
  <Extension>
  Function Contains(this As String, str As String, comparison As StringComparison) As Boolean
    ' An empty search string always returns True, because IndexOf finds it at position 0.
    Return (this.IndexOf(str, comparison) >= 0)
  End Function

  ''' <summary>
  ''' Adds a specially sexed up ToolStripMenuItem
  ''' </summary>
  <Extension>
  Public Function Add(this As ToolStripItemCollection,
                      text As String,
                      onClick As EventHandler,
                      Optional style As FontStyle = FontStyle.Regular) As ToolStripMenuItem
    Dim ts As New ToolStripMenuItem(text, Nothing, onClick)
    With ts
      SwFont.AddFontStyle(.Font, style)
    End With

    this.Add(ts)
    Return ts
  End Function

  ''' <summary>
  ''' Adds a separator to a toolstrip items collection
  ''' </summary>
  <Extension>
  Public Function AddSeparator(this As ToolStripItemCollection) As Integer
    ' Returns the index of the separator within the collection.
    Return this.Add(New ToolStripSeparator())
  End Function

  <Extension()>
  Public Function Add(this As List(Of ToolStripItem), text As String, onClick As EventHandler) As ToolStripMenuItem
    Dim ts As New ToolStripMenuItem(text, Nothing, onClick)
    this.Add(ts)
    Return ts
  End Function

#Region "Thread-safe Ui updates"

  ''' <summary>
  ''' Returns True of the control is a threaded control and it is not safe to modify it
  ''' from the current thread.
  ''' </summary>
  <Extension()>
  Function InvokeNeeded(this As Control) As Boolean
    ' Before the handle exists, InvokeRequired cannot be answered and Invoke cannot run. In that
    ' case the update runs directly on the calling thread.
    Return this.IsHandleCreated AndAlso this.InvokeRequired
  End Function

  <Extension()>
  Public Sub PerformThreadSafeUiUpdates(this As Control, actionUiUpdate As Action, Optional boolWait As Boolean = True)
    If this.InvokeNeeded Then
      If boolWait Then
        ' Invoke blocks until the UI thread has run the update. BeginInvoke returns at once, and
        ' exceptions then surface on the UI thread.
        this.Invoke(actionUiUpdate)
      Else
        this.BeginInvoke(actionUiUpdate)
      End If
    Else
      actionUiUpdate.Invoke
    End If
  End Sub

  <Extension()>
  Function PerformThreadSafeUiValueGetter(Of T)(this As Control, funcUiGetter As Func(Of T)) As T
    If this.InvokeNeeded Then
      ' Invoke returns Object, and the result is converted back to T.
      Return this.Invoke(funcUiGetter)
    Else
      Return funcUiGetter.Invoke
    End If
  End Function

#End Region

  ''' <summary>
  ''' Enables double buffering to avoid flicker when using owner-draw
  '''   
  ''' </summary>
  <Extension()>
  Public Sub EnableDisableDoubleBuffering(this As Control, enabled As Boolean)
    ' DoubleBuffered is protected on Control, so it can only be set through reflection.
    Dim propertyInfo As PropertyInfo = this.[GetType]().
        GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic)
    propertyInfo.SetValue(this, enabled, Nothing)
  End Sub

  ''' <summary>
  ''' Implements immediate if
  ''' </summary>
  ''' <typeparam name="T"></typeparam>
  ''' <param name="condition">A Boolean expression to evaluate</param>
  ''' <param name="trueResult">Value returned if condition evaluates to True</param>
  ''' <param name="falseResult">Value returned if condition evaluates to False</param>
  ''' <returns></returns>
  <Extension()>
  Public Function SwIif(Of T)(condition As Boolean, trueResult As T, falseResult As T) As T
    ' Both values are evaluated before the call, unlike the If operator, which evaluates only the
    ' chosen branch.
    Return If(condition, trueResult, falseResult)
  End Function

  ''' <summary>
  ''' Runs the thread action, blocking the UI with the passed form and closing it
  ''' when the thread action finishes
  ''' </summary>
  <Extension>
  Public Sub RunThreadWithWaitDialog(threadAction As Action, frmWaitDialog As Form, Optional strThreadName As String = "")
    ' We use one manual reset event to go from the thread to form load
    Dim mreFormIsInitialized As New ManualResetEvent(False)
    ' We handle form activated for the sole purpose of setting the event.
    AddHandler frmWaitDialog.Activated, Sub(sender As Object, e As EventArgs)
                                          ' Activated can fire more than once. Setting an already
                                          ' signalled event has no further effect.
                                          mreFormIsInitialized.Set()
                                        End Sub
    Dim threadProc = New Threading.ThreadStart(Sub()
                                                 Try
                                                   ' The worker waits until the dialog is shown, so its
                                                   ' window handle exists before the Invoke that closes
                                                   ' it. An action that finishes quickly could
                                                   ' otherwise try to close a dialog that was never
                                                   ' opened.
                                                   mreFormIsInitialized.WaitOne()
                                                   threadAction.Invoke()
                                                 Finally
                                                   ' Close the form when the thread action finishes
                                                   frmWaitDialog.Invoke(Sub()
                                                                          frmWaitDialog.Close()
                                                                          frmWaitDialog.Dispose()
                                                                          mreFormIsInitialized.Dispose()
                                                                        End Sub)
                                                 End Try
                                               End Sub)
    Dim threadRun = New Threading.Thread(threadProc)
    threadRun.Name = strThreadName
    threadRun.Start()

    ' This form just exists to block the UI while the thread runs.
    ' Do not try to BeginInvoke or Invoke stuff
    frmWaitDialog.ShowDialog
  End Sub

  ''' <summary>
  ''' Executes all the actions in the input list, returning a list of exceptions.
  ''' Ensures that all methods are called, regardless of whether some throw
  ''' Exceptions
  ''' </summary>
  ''' <param name="listActions">A list of Action delegates</param>
  ''' <returns>A list of exceptions</returns>
  <Extension()>
  Public Function EnsureAllActions(listActions As IEnumerable(Of Action)) As IEnumerable(Of Exception)
    ' A list of exceptions to be returned.
    Dim listExceptions As New List(Of Exception)

    ' Check the input list of actions first
    If listActions Is Nothing Then Return listExceptions

    ' The returned list has one entry per action, in order. Nothing marks an action that
    ' completed.
    For Each action In listActions
      Try
        action.Invoke
        ' Add nothing if no exception was thrown so that the passed list
        ' and the returned list correspond 1:1 so the caller can
        ' distinguish which action resulted in which exception or no exception.
        listExceptions.Add(Nothing)
      Catch ex As Exception
        listExceptions.Add(ex)
      End Try
    Next

    Return listExceptions
  End Function

  <Extension()>
  Public Sub ForEach(Of T)(this As IEnumerable(Of T), method As Action(Of T))
    For Each item In this
      method.Invoke(item)
    Next
  End Sub

  <Extension()>
  Public Function ToLower(this As List(Of String)) As List(Of String)
    Dim listLower As New List(Of String)
    For Each item In this
      listLower.Add(item.ToLower)
    Next
    Return listLower
  End Function

#Region "Auto-sizing columns"
  Public Sub AutoSizeColumnsToFitHeaderAndContent(lv As ListView)
    SwListView.AutoSizeColumnsToFitHeaderAndContent(lv)
  End Sub

#End Region


#Region "Controls"

  <Extension()>
  Public Function ToBitmap(this As Control) As Bitmap
    ' The caller owns the returned bitmap and must dispose it.
    Dim bm As New Bitmap(this.Width, this.Height)
    this.DrawToBitmap(bm, New Rectangle(0, 0, this.Width, this.Height))
    Return bm
  End Function


  <Extension()>
  Function GetControls(Of T As Control)(this As Control, _
                                        Optional exceptions As IEnumerable(Of T) = Nothing) _
                                         As IEnumerable(Of T)

    Dim isException As Func(Of T, Boolean) = If(exceptions Is Nothing,
                                                Function(ctrl As T) False,
                                                Function(ctrl As T)
                                                  ' An excluded control is not returned, but its
                                                  ' children are still searched.
                                                  Return exceptions.Contains(ctrl)
                                                End Function)
    Return GetControlsOfType(this, isException)
  End Function

  Private Iterator Function GetControlsOfType(Of T As Control)(ctrl As Control,
                                                      isException As Func(Of T, Boolean)) As IEnumerable(Of T)
    Dim typedControl = TryCast(ctrl, T)
    If typedControl IsNot Nothing AndAlso Not isException(typedControl) Then
      Yield typedControl
    End If

    ' Every control's children are descended into, including those of group boxes and tab
    ' controls.
    For Each childCtrl As Control In ctrl.Controls
      For Each item In GetControlsOfType(childCtrl, isException)
        Yield item
      Next
    Next

  End Function
#End Region

#Region "Attributes"
  <Extension>
  Public Function GetAttribute(Of T As Attribute)(this As MemberInfo) As T
    Return TryCast(Attribute.GetCustomAttribute(this, GetType(T)), T)
  End Function
#End Region

#Region "Control Extensions"


  ''' <summary>
  ''' Implements a version of setting the DateTimePicker so that it "expands" so we can see the
  ''' full date string
  ''' </summary>
  <Extension()>
  Public Sub DoAutosize(this As DateTimePicker)

    With this
      ' Create a graphics object to measure the text's width.
      Using gr As Graphics = .CreateGraphics()
        ' Save the control's value.
        Dim txt As DateTime = .Value
        Try
          ' Get the text's desired width.
          .Value = New DateTime(2016, 12, 28, 23, 59, 59)

          ' 25 pixels is a fixed allowance added to the text width. A further 15 pixels is added
          ' only when the check box is shown.
          .Width = CInt(Math.Ceiling(gr.MeasureString(.Text,
                                      .Font).Width)) + 25 +
                                      SwObjectExtensions.SwIif(Of Integer)(.ShowCheckBox, 15, 0)
        Finally
          ' Restore the control's value.
          .Value = txt
        End Try
      End Using
    End With

  End Sub

#End Region

#Region "DateTime"

  <Extension()>
  Public Function ConvertTime(this As DateTime,
                              sourceTimeZone As TimeZoneInfo,
                              destTimeZone As TimeZoneInfo) As DateTime
    ' If this is an empty date, just return it unchanged
    If SwDate.IsEmptyDate(this) Then Return this

    ' The Kind is reset so the value is read as a time in sourceTimeZone. A Utc or Local Kind that
    ' does not match the source zone would make ConvertTime throw an ArgumentException.
    Return TimeZoneInfo.ConvertTime(DateTime.SpecifyKind(this, DateTimeKind.Unspecified),
                                    sourceTimeZone, destTimeZone)
  End Function

  <Extension>
  Public Function ConvertToUtc(this As DateTime,
                               Optional sourceTimeZone As TimeZoneInfo = Nothing) As DateTime
    If (sourceTimeZone Is Nothing) Then sourceTimeZone = TimeZoneInfo.Local
    Return this.ConvertTime(sourceTimeZone, TimeZoneInfo.Utc)
  End Function

  <Extension>
  Public Function ConvertFromUtc(this As DateTime,
                                 Optional destTimeZone As TimeZoneInfo = Nothing) As DateTime
    If (destTimeZone Is Nothing) Then destTimeZone = TimeZoneInfo.Local

    Return this.ConvertTime(TimeZoneInfo.Utc, destTimeZone)
  End Function


#End Region

#Region "Web Browser"

  ''' <summary>
  ''' Executes Javascript against a web browser's document
  ''' </summary>
  ''' <param name="this">A Web_Browser</param>
  ''' <param name="js">The Javascript code</param>
  ''' <param name="strError">A variable that will receive the error message
  ''' from executing the Javascript, if any</param>
  ''' <remarks>Ensures that the code is executed on the UI thread if needed</remarks>
  <Extension()>
  Public Sub ExecuteScript(this As WebBrowser, js As String,
                           Optional ByRef strError As String = "")
    Try
      ' We need to create a new action and invoke it on the UI thread if needed
      Dim action As New Action(Sub()
                                 ' If the browser or its document is Nothing, nothing runs and no
                                 ' error is reported.
                                 this?.Document?.InvokeScript("eval", {js})
                               End Sub)

      If this?.InvokeNeeded Then
        this.Invoke(Sub()
                      action.Invoke
                    End Sub)
      Else
        action.Invoke
      End If
    Catch ex As Exception
      ' Errors are returned through strError instead of being thrown. On success strError keeps
      ' whatever the caller passed in.
      strError = ex.Message
    End Try

  End Sub

  <Extension>
  Public Sub SetCursor(this As WebBrowser, cursor As String)
    ' The cursor value is placed inside single quotes in script text, so it must not contain a
    ' single quote.
    Dim js As String = $"document.body.style.cursor ='{cursor}';"
    this.ExecuteScript(js)
  End Sub

  ''' <summary>
  ''' Sets the busy cursor inside the browser control to the specified state
  ''' </summary>
  <Extension>
  Public Sub SetWaitCursor(this As WebBrowser, boolOn As Boolean)
    Dim cursor As String = If(boolOn, "wait", "default")
    this.SetCursor(cursor)
  End Sub

#End Region

#Region "CheckBox List"
  ''' <summary>
  ''' Sets all items in a checklistbox
  ''' </summary>
  ''' <param name="this"></param>
  ''' <param name="checked"></param>
  <Extension()>
  Public Sub SetAllItems(this As CheckedListBox, checked As Boolean)
    For i As Integer = 0 To this.Items.Count - 1
      this.SetItemChecked(i, checked)
    Next
  End Sub

  ''' <summary>
  ''' Set the checked state of one item in a checklistbox by passing
  ''' the item, not the index
  ''' </summary>
  ''' <param name="this"></param>
  ''' <param name="item"></param>
  ''' <param name="checked"></param>
  <Extension>
  Public Sub SetItemState(this As CheckedListBox, item As Object, checked As Boolean)
    ' If the item is not in the list, IndexOf returns -1 and SetItemChecked throws
    ' ArgumentOutOfRangeException.
    this.SetItemChecked(this.Items.IndexOf(item), checked)
  End Sub
#End Region

#Region "TSQL Date"

  ''' <summary>
  ''' Pads an int with leading zeroes
  ''' </summary>
  ''' <param name="this"></param>
  ''' <param name="totalWidth">The total width of the padded string</param>
  ''' <returns>The padded string</returns>
  <Extension>
  Public Function AsPaddedString(this As Integer, totalWidth As Integer) As String
    ' Values wider than totalWidth are not cut: 12345 padded to 4 stays "12345", while 7 padded to
    ' 2 becomes "07".
    Return this.ToString.PadLeft(totalWidth, "0"c)
  End Function

  ''' <summary>
  ''' Returns a date time value as a string containing a TSQL date literal
  ''' in ISO 8601 format (yyyy-mm-ddThh:mm:ss) including leading 0s 
  ''' (with year zero-padded to 4 chars)
  ''' </summary>
  ''' <param name="this">The DateTime value</param>
  ''' <returns>The date as a string</returns>
  <Extension>
  Public Function AsTSqlDateTimeLiteral(this As DateTime) As String
    ' The result includes its own single quotes. Milliseconds and the DateTime Kind are dropped.
    ' For example, month 3 is written as "03" and year 5 as "0005".
    Return $"'{this.Year.AsPaddedString(4)}-{this.Month.AsPaddedString(2)}-{this.Day.AsPaddedString(2)}T{this.Hour.AsPaddedString(2)}:{this.Minute.AsPaddedString(2)}:{this.Second.AsPaddedString(2)}'"
  End Function

#End Region

#Region "Dictionary Extensions"
  <Extension>
  Public Function GetValueOrDefault(Of TKey, TValue)(this As IDictionary(Of TKey, TValue), key As TKey) As TValue
    ' A missing key returns the type's default, for example 0 for Integer. A missing key cannot be
    ' told apart from a stored default value.
    Return If(this.ContainsKey(key), this(key), Nothing)
  End Function

  ''' <summary>
  ''' Attempts to remove a key from a dictionary
  ''' </summary>
  ''' <typeparam name="TKey"></typeparam>
  ''' <typeparam name="TValue"></typeparam>
  ''' <param name="this"></param>
  ''' <param name="key"></param>
  ''' <returns></returns>
  <Extension>
  Public Function SafeRemove(Of TKey, TValue)(this As IDictionary(Of TKey, TValue), key As TKey) As Boolean
    ' Returns True only when the key was present and removed.
    If (this.ContainsKey(key)) Then
      this.Remove(key)
      Return True
    End If
    Return False
  End Function

#End Region

#Region "List Extensions"
  ''' <summary>
  ''' Swap items at the two indices passed in the input list
  ''' Subject to bounds checking
  ''' </summary>
  ''' <typeparam name="T"></typeparam>
  ''' <param name="this"></param>
  ''' <param name="idx1"></param>
  ''' <param name="idx2"></param>
  ''' <remarks>Subject to bounds checking</remarks>
  <Extension>
  Public Sub Swap(Of T)(this As IList(Of T), idx1 As Integer, idx2 As Integer)
    If (this Is Nothing) Then Return
    If (idx1 = idx2) Then Return
    ' A Nothing list, equal indices or an index out of range leave the list unchanged, without an
    ' error.
    If ((idx1 < 0) OrElse
      (idx1 >= this.Count)) Then Return
    If ((idx2 < 0) OrElse
      (idx2 >= this.Count)) Then Return
    Dim tmp As T = this(idx1)
    this(idx1) = this(idx2)
    this(idx2) = tmp
  End Sub
#End Region


  ''' <summary>
  ''' Sets the Height dimension of a label after measuring the required heights given the text
  ''' because label doesn't implement this automatically.
  ''' </summary>
  ''' <param name="this"></param>
  ''' <remarks>Doesn't work if AutoSize is true</remarks>
  <Extension>
  Public Sub AutoSizeHeight(this As Label)
    If this Is Nothing Then Return
    If this.AutoSize Then Return
    Using g As Graphics = this.CreateGraphics()
      ' Passing the label's width makes the measurement wrap the text, so the height covers all
      ' wrapped lines.
      Dim size As SizeF = g.MeasureString(this.Text, this.Font, this.Width)
      this.Height = CInt(size.Height)
    End Using
  End Sub

End Module
End Namespace
