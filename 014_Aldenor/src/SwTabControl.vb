' Shared helpers for WinForms TabControl pages. Pages are shown or hidden by adding them to or
' removing them from TabPages. The add, insert and move helpers check Contains first, so a page is
' never added twice. Other helpers find pages by Name or Text and walk up the parent chain from a
' control to its page and tab control. The rest enable page contents and widen the parent form to
' fit the tab headers.
Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports Aldenor.Windows.Forms

Public Class SwTabControl
   Public Shared Function FindTabPageByName(ByVal tc As TabControl, ByVal strTabPageName As String) As TabPage
      For Each tp As TabPage In tc.TabPages
         If tp.Name = strTabPageName Then
            Return tp
         End If
      Next

      Return Nothing
   End Function

   Public Shared Function FindTabPageByText( _
              ByVal tc As TabControl, _
              ByVal strTabName As String, _
              Optional ByVal boolIgnoreCase As Boolean = False) _
              As TabPage
      ' Each page is tested for an exact match first, then case-insensitively if boolIgnoreCase is
      ' set, page by page. An earlier page that matches only by case therefore wins over a later
      ' exact match.
      For Each tp As TabPage In tc.TabPages
         If tp.Text = strTabName Then
            Return tp
         End If
         If boolIgnoreCase AndAlso (tp.Text.ToLower = strTabName.ToLower) Then
            Return tp
         End If
      Next

      Return Nothing
   End Function

   Public Shared Sub AddTabPage(ByVal tc As TabControl, ByVal tp As TabPage)
      SwTabControl.ShowTabPage(tc, tp, True)
   End Sub

   Public Shared Sub RemoveTabPage(ByVal tc As TabControl, ByVal tp As TabPage)
      SwTabControl.ShowTabPage(tc, tp, False)
   End Sub

   ''' <summary>
   ''' An intIndex of -1 appends and any other value inserts at that position. A page already
   ''' present stays where it is whatever intIndex says, and removing an absent page does nothing.
   ''' </summary>
   Public Shared Sub ShowTabPage( _
              ByVal tc As TabControl, _
              ByVal tp As TabPage, _
              ByVal boolShow As Boolean, _
              Optional ByVal intIndex As Int32 = -1)
      If tc Is Nothing Then Exit Sub
      If tp Is Nothing Then Exit Sub

      If boolShow Then
         If tc.TabPages.Contains(tp) Then Exit Sub

         If intIndex = -1 Then
            tc.TabPages.Add(tp)
         Else
            tc.TabPages.Insert(intIndex, tp)
         End If
      Else
         If tc.TabPages.Contains(tp) = False Then Exit Sub

         tc.TabPages.Remove(tp)
      End If
   End Sub

   Public Shared Sub AddTabPageToFront(ByVal tc As TabControl, ByVal tp As TabPage)
      InsertTabPage(tc, tp, 0)
   End Sub

   Public Shared Sub AddTabPageToEnd(ByVal tc As TabControl, ByVal tp As TabPage)
      If tc Is Nothing Then Exit Sub
      If tp Is Nothing Then Exit Sub

      ' Removing first turns this into a move, so a page already present ends up last.
      If tc.TabPages.Contains(tp) Then
         tc.TabPages.Remove(tp)
      End If

      tc.TabPages.Add(tp)
   End Sub

   Public Shared Sub InsertTabPage( _
              ByVal tc As TabControl, _
              ByVal tp As TabPage, _
              ByVal intIndex As Int32)
      If tc Is Nothing Then Exit Sub
      If tp Is Nothing Then Exit Sub

      ' A page already at intIndex is left alone; otherwise it is removed first, so intIndex
      ' refers to the list without it. For example, moving page 0 of four to index 2 leaves it at
      ' index 2.
      If tc.TabPages.Contains(tp) Then
         If tc.TabPages.IndexOf(tp) = intIndex Then
            Exit Sub
         Else
            tc.TabPages.Remove(tp)
         End If
      End If

      tc.TabPages.Insert(intIndex, tp)
   End Sub

   Public Shared Sub EnableAllControlsOnTabPages( _
              ByVal tc As TabControl, _
              ByVal boolEnabled As Boolean)
      For Each tp As TabPage In tc.TabPages
         ' Only direct children of each page are set. Controls nested inside those children follow
         ' their container's Enabled state in WinForms.
         For Each tc2 As Control In tp.Controls
            tc2.Enabled = boolEnabled
         Next
      Next
   End Sub

   Public Shared Function FindParentTabPage(ByVal ctrl As Control) As TabPage
      ' Starts with ctrl itself, so a TabPage passed in is returned as is. Reaching the top
      ' without a TabPage leaves ctrl as Nothing, and the result is Nothing.
      While ctrl Is Nothing = False
         If ctrl.GetType.IsSubclassOf(GetType(TabPage)) Then
            Exit While
         ElseIf ctrl.GetType Is GetType(TabPage) Then
            Exit While
         End If

         ctrl = ctrl.Parent
      End While

      Return TryCast(ctrl, TabPage)
   End Function

   Public Shared Function FindParentTabControl(ByVal ctrl As Control) As TabControl
      Dim tp As TabPage = FindParentTabPage(ctrl)

      If tp Is Nothing Then Return Nothing
      If tp.Parent Is Nothing Then Return Nothing

      If TypeOf tp.Parent Is TabControl Then
         Return TryCast(tp.Parent, TabControl)
      End If

      Return Nothing
   End Function

   ''' <summary>
   ''' Only ever grows the form. The right edge of the last tab header plus 1 is compared with the
   ''' control's width. For example, a header X of 300 and width of 80 give 381, and with a 350-wide
   ''' control the form widens by 31.
   ''' </summary>
   Public Shared Sub ResizeForm(ByVal tc As TabControl)
      ' Only bother if there's at leat one tab page.
      If tc.TabPages.Count = 0 Then Exit Sub

      Dim frm As Form = SwForm.FindParentForm(tc)

      If frm Is Nothing Then Exit Sub

      ' Get the right edge of the last tab page.
      Dim rect As Drawing.Rectangle = tc.GetTabRect(tc.TabPages.Count - 1)
      Dim intTabPageRightX As Int32 = rect.X + rect.Width + 1

      ' Compute how much the form should grow or shrink.
      Dim intSizeChange As Int32 = intTabPageRightX - tc.Width

      ' Make the form bigger, if necessary.
      If intSizeChange > 0 Then
         frm.Width += intSizeChange
      End If
   End Sub
End Class
