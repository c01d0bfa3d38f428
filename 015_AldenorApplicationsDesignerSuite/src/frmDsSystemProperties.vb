' Loads the summary properties (title, author, subject, keywords, comments) of a file through
' SwOleFileProperties into text boxes, lets the user edit them, and writes them back on OK.
' Initialize must run first: it stores the globals and file name, fills the fields, and shows the
' system-properties tab only for files with a "vsd" extension, loading it from the custom property
' "Ds.System.PropertyCodeString". btnOK_Click reopens the file, writes the edited fields and, when
' that tab is present, the property code string, then saves. GetPropertiesForRtfDisplay renders
' the current field values as RTF.
Imports System.Text
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Types

Public Class frmDsSystemProperties
    Inherits System.Windows.Forms.Form

    Private mvarDsGlobals As DsGlobals
    Private mvarFileName As String

    Public Property DsGlobals() As DsGlobals
        Get
            Return mvarDsGlobals
        End Get
        Set(ByVal Value As DsGlobals)
            mvarDsGlobals = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return mvarFileName
        End Get
        Set(ByVal Value As String)
            mvarFileName = Value
        End Set
    End Property

    ' Backslashes and braces are escaped so typed text is not read as RTF markup.
    Private Shared Function EscapeRtfText(ByVal strText As String) As String
        Return strText.Replace("\", "\\").Replace("{", "\{").Replace("}", "\}")
    End Function

    ''' <summary>
    ''' Builds one RTF group in which each label is bold and each entry ends with \par. Typed text
    ''' is escaped, so a title typed as a{b} is written as a\{b\}.
    ''' </summary>
    Public Function GetPropertiesForRtfDisplay() As String

        Dim objSb As New StringBuilder

        objSb.Append("{\rtf1\ansi ")

        objSb.Append("\b File Name:\b0  " + SwFile.FileSpecFileName(FileName) + " \par ")

        Try

            objSb.Append("\b Title:\b0  " + EscapeRtfText(txtSummaryTitle.Text) + " \par ")
            objSb.Append("\b Author:\b0  " + EscapeRtfText(txtSummaryAuthor.Text) + " \par ")
            objSb.Append("\b Subject:\b0  " + EscapeRtfText(txtSummarySubject.Text) + " \par ")
            objSb.Append("\b Keywords:\b0  " + EscapeRtfText(txtSummaryKeywords.Text) + " \par ")
            objSb.Append("\b Comments:\b0  " + EscapeRtfText(txtSummaryComments.Text) + " \par ")

            ' Only "vsd" files get the SystemProperties fragment. An exception here or above is
            ' swallowed, which leaves a partial list.
            If SwFile.FileSpecFileExt(FileName).ToLower = "vsd" Then _
                            objSb.Append(SystemProperties.GetPropertiesForRtfDisplay)
        Catch RETURN_EX As Exception
        End Try
        objSb.Append("}")

        Return objSb.ToString
    End Function

    Public Sub Initialize( _
            ByVal dsGlobals As DsGlobals, _
            ByVal strFileName As String, _
            Optional ByVal intPageNumber As Integer = 1 _
        )
        Me.DsGlobals = dsGlobals
        Me.FileName = strFileName
        Dim objOFP As SwOleFileProperties = Nothing

        Try    'For OpenError in particular.

            objOFP = New SwOleFileProperties
            objOFP.OpenFile(strFileName, True)

            ' The fields are cleared before reading, so a failed read leaves them empty rather
            ' than showing values from a file loaded earlier into this form.
            txtSummaryAuthor.Text = ""
            txtSummaryComments.Text = ""
            txtSummaryKeywords.Text = ""
            txtSummarySubject.Text = ""
            txtSummaryTitle.Text = ""
            Try

                txtSummaryAuthor.Text = Trim(SwString.StrNotNull(objOFP.SummaryProperties.Author))
                txtSummaryComments.Text = Trim(SwString.StrNotNull(objOFP.SummaryProperties.Comments))
                txtSummaryKeywords.Text = Trim(SwString.StrNotNull(objOFP.SummaryProperties.Keywords))
                txtSummarySubject.Text = Trim(SwString.StrNotNull(objOFP.SummaryProperties.Subject))
                txtSummaryTitle.Text = Trim(SwString.StrNotNull(objOFP.SummaryProperties.Title))

            Catch RETURN_EX As Exception
            End Try
            ' The file is closed before the custom property is read through the shared
            ' GetCustomPropertyValueString, which takes the file name rather than this instance.
            objOFP.CloseFile()

            If SwFile.FileSpecFileExt(strFileName).ToLower = "vsd" Then
                Dim strPropertyCodeStringCurrent As String = _
                    SwOleFileProperties.GetCustomPropertyValueString(strFileName, "Ds.System.PropertyCodeString")
                SystemProperties.Initialize(Me.DsGlobals, strPropertyCodeStringCurrent)

                ' The Contains checks let repeated calls switch between file types without adding
                ' the tab twice or removing a tab that is absent.
                If Me.TabControl1.TabPages.Contains(tbpSystemProperties) = False Then
                    Me.TabControl1.TabPages.Add(tbpSystemProperties)
                End If
            Else
                If Me.TabControl1.TabPages.Contains(tbpSystemProperties) = True Then
                    Me.TabControl1.TabPages.Remove(tbpSystemProperties)
                End If
            End If
            ' Only the value 2 changes the selected tab. Other values leave the selection as it
            ' was.
            If intPageNumber = 2 Then _
                Me.TabControl1.SelectedTab = tbpSystemProperties
        Catch RETURN_EX As Exception
            ' The error will be normally be from opening a file that is not available.
        End Try
    End Sub

    Private Function StrIfEmptyThenOneSpace(ByVal str As String) As String
        ' Maps "" to " " and returns any other text unchanged, so a cleared field is written as a
        ' single space.
        If str = "" Then Return " " Else Return str
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim strError As String = String.Empty

        Try

            Dim ldt As DateTime = System.IO.File.GetLastWriteTime(FileName)

            Dim objOFP As SwOleFileProperties

            objOFP = New SwOleFileProperties
            ' OpenFile reports failure as a returned message, with empty meaning success. The
            ' writes below still run on failure, but SaveFile is skipped.
            strError = objOFP.OpenFile(FileName, False)

            Try
                objOFP.SummaryProperties.Author = StrIfEmptyThenOneSpace(txtSummaryAuthor.Text)
                objOFP.SummaryProperties.Comments = StrIfEmptyThenOneSpace(txtSummaryComments.Text)
                objOFP.SummaryProperties.Keywords = StrIfEmptyThenOneSpace(txtSummaryKeywords.Text)
                objOFP.SummaryProperties.Subject = StrIfEmptyThenOneSpace(txtSummarySubject.Text)
                objOFP.SummaryProperties.Title = StrIfEmptyThenOneSpace(txtSummaryTitle.Text)

                ' The tab is present only when Initialize saw a "vsd" file, so the property code
                ' string is written only for those files.
                If Me.TabControl1.TabPages.Contains(tbpSystemProperties) = True Then
                    Dim strPropertyCodeString As String = SystemProperties.PropertyCodeString
                    objOFP.CustomPropertyValueString("Ds.System.PropertyCodeString") = _
                        strPropertyCodeString
                End If

                If strError = String.Empty Then strError = objOFP.SaveFile()
            Catch RETURN_EX As Exception
                ' An open error takes precedence over a later exception message, so the first
                ' failure is the one shown.
                If strError = String.Empty Then strError = RETURN_EX.Message
            End Try
            objOFP.CloseFile()

        Catch RETURN_EX As Exception
            ' Failures outside the inner block, such as creating or closing the properties object,
            ' replace any earlier message.
            strError = RETURN_EX.Message
        End Try
        ' A failed open, write or save is shown, and the dialog then reports Cancel, so OK means
        ' the properties were saved.
        If strError <> String.Empty Then
            MessageBox.Show("Unable to save the properties: " & strError, "Designer Suite 2005", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.DialogResult = DialogResult.Cancel
        End If
        ' The form is hidden rather than closed, so the caller keeps the instance and can read its
        ' DialogResult.
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Nothing is written. The file keeps its stored properties.
        Me.Hide()
    End Sub
End Class
