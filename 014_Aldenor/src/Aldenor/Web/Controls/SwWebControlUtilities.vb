' Shared helpers that attach client-side script attributes to web controls and fill DropDownLists.
' The Populate methods only append, so items already in the list stay ahead of the new ones, and
' most can first add a blank entry. SetListboxValue selects a value and reports failure as False
' instead of throwing.
Imports System.Web.UI.WebControls
Imports Aldenor.Data

Namespace Aldenor.Web.Controls

Public Class SwWebControlUtilities

    ''' <summary>
    ''' Returning confirm's result from onclick cancels the button's submit when the user presses
    ''' Cancel.
    ''' </summary>
    Public Shared Sub AddConfirmBox(btn As Button, strMessage As String)

        btn.Attributes.Add("onclick", "return confirm('" & strMessage & "');")

    End Sub

    Public Shared Sub AddOnClick(ctrl As WebControl, strScript As String)

        ctrl.Attributes.Add("onclick", strScript)

    End Sub

    Public Shared Sub AddBehavior(ctrl As WebControl, strBehaviorHtcFileName As String)

        ctrl.Attributes.Add("style", "behavior:url(" & strBehaviorHtcFileName & ")")

    End Sub

    ''' <summary>
    ''' The previous background colour is stored in the style's foregroundColor slot, which
    ''' onmouseout copies back and then clears.
    ''' </summary>
    Public Shared Sub AddHighlightOnMouseOverBehavior(ctl As WebControl, strHighlightColor As String)

        ctl.Attributes.Add("onmouseover", "this.style.cursor='hand'; this.style.foregroundColor=this.style.backgroundColor; this.style.backgroundColor='" & strHighlightColor.ToLower() & "';")
        ctl.Attributes.Add("onmouseout", "this.style.backgroundColor=this.style.foregroundColor;this.style.foregroundColor='';")

    End Sub

    Public Shared Sub AddHighlightTextOnMouseOverBehavior(ctl As WebControl, strHighlightColor As String)

        ctl.Attributes.Add("onmouseover", "this.style.cursor='hand'; this.style.color='" & strHighlightColor.ToLower() & "';")
        ctl.Attributes.Add("onmouseout", "this.style.color='';")

    End Sub

    ''' <summary>
    ''' Each number's text is also its value, and the blank entry has value "0". With 1 to 3 the
    ''' items are "", "1", "2", "3". If intMin exceeds intMax, only the blank entry is added.
    ''' </summary>
    Public Shared Sub PopulateListBoxWithIntegers(lbx As DropDownList, intMin As Integer, intMax As Integer, Optional boolIncludeEmptyStringForZero As Boolean = True)

        If boolIncludeEmptyStringForZero Then
            lbx.Items.Add(New ListItem("", "0"))
        End If

        For i As Integer = intMin To intMax
            lbx.Items.Add(New ListItem(CStr(i)))
        Next

    End Sub
    ''' <summary>
    ''' Walks whole OLE Automation day numbers. CInt rounds, so a time of day can move the start or
    ''' end by one day. Step 7 from a Monday lists every Monday up to dtEndDate.
    ''' </summary>
    Public Shared Sub PopulateListBoxWithDateRange(lbx As DropDownList, dtStartDate As DateTime, dtEndDate As DateTime, intStep As Integer, Optional boolIncludeEmptyString As Boolean = True)

        If boolIncludeEmptyString Then
            lbx.Items.Add(New ListItem(""))
        End If

        For d As Integer = CInt(dtStartDate.ToOADate) To CInt(dtEndDate.ToOADate) Step intStep
            Dim dt As DateTime = DateTime.FromOADate(d)

            Dim dts As String = Types.SwDate.Format(dt, "MM/dd/yyyy")
            lbx.Items.Add(New ListItem(dts))

        Next

    End Sub

    ''' <summary>
    ''' When the blank entry is added, i starts at 1, so strText(0) is not listed. {"a","b","c"}
    ''' gives "", "b", "c".
    ''' </summary>
    Public Shared Sub PopulateListBoxWithArray(lbx As DropDownList, strText() As String, Optional boolIncludeEmptyString As Boolean = True, Optional strEmptyStringValue As String = "")
        Dim i As Integer = 0

        If boolIncludeEmptyString Then
            lbx.Items.Add(New ListItem("", strEmptyStringValue))
            i = 1
        End If

        For i = i To strText.Length - 1
            lbx.Items.Add(New ListItem(strText(i)))
        Next

    End Sub

    ''' <summary>
    ''' Values are array indices, so the selected value maps back to a position in strText. The
    ''' blank entry takes index 0 with value "0", replacing strText(0).
    ''' </summary>
    Public Shared Sub PopulateListBoxWithArrayAndIndex(lbx As DropDownList, strText() As String, Optional boolIncludeEmptyStringForZero As Boolean = True)

        Dim i As Integer = 0
        If boolIncludeEmptyStringForZero Then
            lbx.Items.Add(New ListItem("", "0"))
            i = 1
        End If

        For i = i To strText.Length - 1
            lbx.Items.Add(New ListItem(strText(i), CStr(i)))
        Next

    End Sub

    ''' <summary>
    ''' The extra first item is added only when both its text and its value are given. Padding: with
    ''' width 10 and a first field of "Smith", five spaces go before the second field. A first field
    ''' that is longer gets no padding because of Math.Max. With width 0, two spaces separate the
    ''' fields.
    ''' </summary>
    Public Shared Sub PopulateListBoxWithDataTable(lbx As DropDownList, dt As DataTable, strValueFieldName As String, strDisplayFieldName As String, Optional strDisplayFieldName2 As String = "", Optional intPadDisplayField1Width As Integer = 0, Optional strFirstItemDisplay As String = Nothing, Optional strFirstItemValue As String = Nothing)

        If strFirstItemDisplay IsNot Nothing AndAlso strFirstItemValue IsNot Nothing Then
            lbx.Items.Add(New ListItem(strFirstItemDisplay, strFirstItemValue))

        End If


        For Each dr As DataRow In dt.Rows

            Dim strValue As String = SwDataRow.GetStringValue(dr, strValueFieldName, "", "")
            Dim strDisplay As String = SwDataRow.GetStringValue(dr, strDisplayFieldName, "", "")

            If strDisplayFieldName2 <> "" Then
                If intPadDisplayField1Width = 0 Then
                    strDisplay = strDisplay & "  " & SwDataRow.GetStringValue(dr, strDisplayFieldName2, "", "")
                Else
                    strDisplay = strDisplay & Space(Math.Max(0, intPadDisplayField1Width - strDisplay.Length)) & SwDataRow.GetStringValue(dr, strDisplayFieldName2, "", "")
                End If

            End If
            lbx.Items.Add(New ListItem(strDisplay, strValue))
        Next

    End Sub

    ''' <summary>
    ''' Setting SelectedValue to a value that is not in the list throws, and that case comes back as
    ''' False.
    ''' </summary>
    Public Shared Function SetListboxValue(lbx As DropDownList, strValue As String) As Boolean

        Try
            lbx.SelectedValue = strValue
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function


End Class

End Namespace
