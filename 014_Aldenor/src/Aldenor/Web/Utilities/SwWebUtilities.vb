' Shared helpers for ASP.NET pages. They register startup scripts for focus, alerts, new windows,
' arbitrary script and a debugger break, and they register hidden fields. They also log one hit
' row to an OLE DB table, read and write cookies, find which btn-named key was posted, and stop
' Enter from submitting through text boxes. Every script registration except focus and
' Enter-blocking takes a fresh key from the shared counter, so repeated calls are all kept. The
' focus script is keyed by control name, and the Enter-blocking script uses a fixed key.
Imports sw = Aldenor
Imports System.Web
Imports System.Web.UI

Namespace Aldenor.Web.Utilities

Public Class SwWebUtilities

#Region "IIS Servers"

    ''' <summary>
    ''' Reads the physical application path from the IIS server variables, which needs a current
    ''' HttpContext.
    ''' </summary>
    Public Shared Function WebApplicationPath() As String

        Return System.Web.HttpContext.Current.Request.ServerVariables("APPL_PHYSICAL_PATH")

    End Function

#End Region

#Region "Javascript directives"

    ''' <summary>
    ''' Shared by every page and request in the application. Each registration increments it so the
    ''' key is unique.
    ''' </summary>
    Private Shared intClientScriptID As Integer = 0

    ''' <summary>
    ''' The key includes the control name, so a second call for the same control on one page is
    ''' ignored. The null check in the script makes a missing id do nothing.
    ''' </summary>
    Shared Sub SetFocusControl(pag As Page, strControlName As String, boolSelectAllText As Boolean)
        Dim strScript As String = _
            "<script language=""javascript"">" & _
            "  var control = document.getElementById(""" & strControlName & """);" & _
            "  if( control != null ){" & _
            "      control.focus();" & _
                   CType(Interaction.IIf(boolSelectAllText, " control.select();", ""), String) & _
            "  }" & _
            "   </script>"
        pag.ClientScript.RegisterStartupScript(pag.GetType(), "SetFocusTo" & strControlName, strScript)

    End Sub

    ''' <summary>
    ''' Single quotes become double quotes so they cannot close the single-quoted JavaScript string.
    ''' For example, "Can't save" is shown as Can"t save.
    ''' </summary>
    Public Shared Sub RegisterClientAlert(pag As Page, strMsg As String)

        Dim strScript As String = _
            "<script language=""javascript"">" & _
            "    alert('" & strMsg.Replace("'", """") & "');" & _
            "</script>"
        intClientScriptID += 1
        pag.ClientScript.RegisterStartupScript(pag.GetType(), "ClientAlert" & intClientScriptID.ToString(), strScript)

    End Sub

    ''' <summary>
    ''' The VB literal "\n" reaches JavaScript as an escape and becomes a line break. Heading
    ''' "Errors:" with messages a and b displays Errors:, then "   * a" and "   * b" on separate
    ''' lines.
    ''' </summary>
    Public Shared Sub RegisterClientAlert(pag As Page, alMessages As ArrayList, strHeading As String)

        Dim strMessage As String = strHeading
        For Each msg As String In alMessages
            strMessage &= "\n   * " & msg
        Next
        Call RegisterClientAlert(pag, strMessage)

    End Sub

    Public Shared Sub RegisterOpenNewWindow(pag As Page, strHref As String)
        Dim strScript As String = _
            "<script language=""javascript"">" & _
            "    window.open('" & strHref & "');" & _
            "</script>"
        intClientScriptID += 1
        pag.ClientScript.RegisterStartupScript(pag.GetType(), "ClientOpenWindow" & intClientScriptID.ToString(), strScript)

    End Sub

    ''' <summary>
    ''' Script that already begins with &lt;script, in any case, is registered as is. Anything else
    ''' is wrapped in script tags.
    ''' </summary>
    Public Shared Sub RegisterClientScript( _
            ByVal pag As Page, _
            ByVal strScript As String)

        Dim script As String

        If Not strScript.ToLower.StartsWith("<script") Then
            script = "<script language=""javascript"">" & strScript & "</script>"
        Else
            script = strScript
        End If

        intClientScriptID += 1
        pag.ClientScript.RegisterStartupScript(pag.GetType(), "ClientScript" & intClientScriptID.ToString(), script)

    End Sub

    Public Shared Sub RegisterHiddenField(pag As Page, strHiddenFieldName As String, strHiddenFieldInitialValue As String)

        pag.ClientScript.RegisterHiddenField(strHiddenFieldName, strHiddenFieldInitialValue)

    End Sub

    ''' <summary>
    ''' The debugger statement pauses only when the browser's developer tools are open.
    ''' </summary>
    Public Shared Sub RegisterClientBreakToDebugger(ByVal pag As Page)

        Dim strScript As String = _
            "<script language=""javascript"">debugger; </script>"

        intClientScriptID += 1
        pag.ClientScript.RegisterStartupScript(pag.GetType(), "ClientScriptBreak" & intClientScriptID.ToString(), strScript)

    End Sub

#End Region

#Region "Hit Counts"

    ''' <summary>
    ''' Connection string and table name come from app settings. It returns error text, or empty on
    ''' success. If the connection cannot be opened, nothing is inserted and the open error is
    ''' returned, so logging never stops the request. Host name, address and referrer are each cut
    ''' to 50 characters.
    ''' </summary>
    Public Shared Function HitCountsLogSession(request As HttpRequest) As String

        Dim strError As String = String.Empty

        Dim strConnectionString As String = sw.IO.SwFile.AppSetting("HitCountDatabasePath", "")
        Dim strTableName As String = sw.IO.SwFile.AppSetting("HitCountTableName", "")

        Dim swdb As New sw.Data.SwDbConnection(strConnectionString)

        With swdb

            Dim cmd = .OleDbOpen(strError, False)
            If cmd Is Nothing Then
                '   no database — web app should not die because it cannot log hit counts!

            Else

                Dim strRef As String = ""
                If request.UrlReferrer IsNot Nothing Then strRef = request.UrlReferrer().ToString()

                Dim strSQL As String = "INSERT INTO [" & strTableName & "] (TStamp, UrlHostName, UrlHostAddress, UrlReferrer) VALUES (" _
                    & Types.SwDate.FormatMsSql(Now) & ", " _
                    & Types.SwString.StrSql(Left(Types.SwString.StrNotNull(request.UserHostName), 50)) & "," _
                    & Types.SwString.StrSql(Left(Types.SwString.StrNotNull(request.UserHostAddress), 50)) & "," _
                    & Types.SwString.StrSql(Left(Types.SwString.StrNotNull(strRef), 50)) & ")"

                sw.Data.SwOleDb.ExecuteNonQuery(cmd, strSQL, strError)
                If strError <> "" Then
                End If

            End If

            ' Called on both branches, so the connection is closed whether or not the insert ran.
            .OleDbClose()

        End With

        Return strError

    End Function

#End Region

#Region "Cookies"

    ''' <summary>
    ''' When no context is passed, the current request's context is used.
    ''' </summary>
    Public Shared Function CookieExists(strCookieName As String, Optional context As HttpContext = Nothing) As Boolean

        If context Is Nothing Then context = HttpContext.Current

        Dim c As HttpCookie = context.Request.Cookies(strCookieName)
        Return c IsNot Nothing

    End Function

    Public Shared Function GetCookieValue(strCookieName As String, Optional strIfNotFound As String = "", Optional context As HttpContext = Nothing) As String

        If context Is Nothing Then context = HttpContext.Current

        Dim c As HttpCookie = context.Request.Cookies(strCookieName)
        ' A cookie that is present but empty returns its own empty value, not strIfNotFound.
        If c Is Nothing Then Return strIfNotFound
        Return c.Value

    End Function

    ''' <summary>
    ''' Indexing response.Cookies by name creates the cookie if it is absent. The expiry is three
    ''' months after the server's local time. False is returned only when response is Nothing.
    ''' </summary>
    Public Shared Function SetCookieValue(strCookieName As String, strCookieValue As String, response As HttpResponse) As Boolean

        If response Is Nothing Then Return False

        response.Cookies(strCookieName).Value = strCookieValue
        response.Cookies(strCookieName).Expires = Now.AddMonths(3)

        Return True

    End Function

#End Region

#Region "Forms"

    ''' <summary>
    ''' Returns the first form key that begins with "btn", case-sensitive, in posted order. A
    ''' browser posts only the name of the submit button that was clicked, so button names must
    ''' start with "btn". Returns empty when there is none.
    ''' </summary>
    Public Shared Function GetButtonPressed(request As HttpRequest) As String

        For Each strKey As String In request.Form
            If strKey.StartsWith("btn") Then Return strKey
        Next

        Return String.Empty

    End Function

#End Region

#Region "Disable enter as submit"

    ''' <summary>
    ''' Registers the keypress handler once under a fixed key, then tags every TextBox in the page
    ''' tree. The handler returns false for keyCode 13 (Enter), which cancels that keypress.
    ''' </summary>
    Public Shared Sub DisableEnterAsSubmit(pag As Page)

        Dim strScript As String = _
            "<script language=""javascript"">" & _
            "    function onkeypress_NoEnter() {" & _
            "        return !(window.event && window.event.keyCode == 13); " & _
            "    }" & _
            "</script>"
        pag.ClientScript.RegisterStartupScript(pag.GetType(), "DisableEnterAsSubmit_Javascript", strScript)

        DisableEnterAsSubmitOnTextboxes(pag)

    End Sub

    ''' <summary>
    ''' Recurses into every child, including TextBoxes. An exception while checking one control is
    ''' swallowed so the walk goes on.
    ''' </summary>
    Private Shared Sub DisableEnterAsSubmitOnTextboxes(ctlParent As Control)
        For Each ctl As Control In ctlParent.Controls
            Try
                If sw.Data.SwType.IsSameClassOrSubclass(ctl, GetType(System.Web.UI.WebControls.TextBox)) Then
                    Dim txt As System.Web.UI.WebControls.TextBox = CType(ctl, System.Web.UI.WebControls.TextBox)
                    txt.Attributes.Add("onkeypress", "return onkeypress_NoEnter()")

                End If
            Catch ex As Exception
            End Try

            DisableEnterAsSubmitOnTextboxes(ctl)

        Next

    End Sub

#End Region

End Class

End Namespace
