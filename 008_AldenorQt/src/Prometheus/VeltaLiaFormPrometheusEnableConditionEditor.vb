Imports System.Xml
Imports Microsoft.Office.Interop

''' <summary>
''' Edits one enable condition of a Prometheus question: the condition text beside the list of the
''' questions' property names, either of which a double-click adds to the condition. The questions
''' come from a questions worksheet (column PropertyName under a header in row 1) or from an XML
''' file (every PropertyName attribute or element).
''' </summary>
Public Class VeltaLiaFormPrometheusEnableConditionEditor
    Inherits System.Windows.Forms.Form

    Friend WithEvents lbxPropertyNames As System.Windows.Forms.ListBox
    Friend WithEvents txtCondition As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    ''' <summary>
    ''' The property names read by the last XML call, reused when a call asks for the cache.
    ''' </summary>
    Private Shared mvarCachedPropertyNames As List(Of String)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lbxPropertyNames = New System.Windows.Forms.ListBox
        Me.txtCondition = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.lbxPropertyNames.Location = New System.Drawing.Point(8, 8)
        Me.lbxPropertyNames.Size = New System.Drawing.Size(200, 212)
        Me.lbxPropertyNames.Sorted = True
        Me.txtCondition.Location = New System.Drawing.Point(216, 8)
        Me.txtCondition.Multiline = True
        Me.txtCondition.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCondition.Size = New System.Drawing.Size(320, 212)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(380, 228)
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(461, 228)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(544, 260)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbxPropertyNames, Me.txtCondition, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Enable Condition"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Shows the editor with the questions of the worksheet; returns the edited condition, or the
    ''' current one when canceled.
    ''' </summary>
    Public Function InitializeAndShow(ByVal xlsQuestions As Excel.Worksheet, ByVal strCurrentCondition As String, _
                                      ByRef boolCanceled As Boolean, ByRef strError As String) As String
        Dim lstNames As New List(Of String)
        Dim intColumn As Integer
        Dim intRow As Integer

        For intColumn = 1 To xlsQuestions.UsedRange.Columns.Count
            If CStr(CType(xlsQuestions.Cells(1, intColumn), Excel.Range).Value2) = "PropertyName" Then Exit For
        Next
        If intColumn > xlsQuestions.UsedRange.Columns.Count Then
            strError = "The worksheet '" & xlsQuestions.Name & "' has no PropertyName column."
        Else
            For intRow = 2 To xlsQuestions.UsedRange.Rows.Count
                Dim strName As String = CStr(CType(xlsQuestions.Cells(intRow, intColumn), Excel.Range).Value2)
                If strName <> "" AndAlso Not lstNames.Contains(strName) Then lstNames.Add(strName)
            Next
        End If
        Return ShowEditor(lstNames, strCurrentCondition, boolCanceled)
    End Function

    ''' <summary>
    ''' Shows the editor with the questions of the XML file, or of the last file read when
    ''' boolUseCacheQuestions is set and one was read.
    ''' </summary>
    Public Function InitializeAndShow(ByVal strDocFullPath As String, ByVal strCurrentCondition As String, ByVal boolUseCacheQuestions As Boolean, _
                                      ByRef boolCanceled As Boolean, ByRef strError As String) As String
        If Not boolUseCacheQuestions OrElse mvarCachedPropertyNames Is Nothing Then
            Dim xmlDoc As New XmlDocument
            Try
                xmlDoc.Load(strDocFullPath)
            Catch ex As Exception
                strError = "Unable to read questions from '" & strDocFullPath & "': " & ex.Message
                Return ShowEditor(New List(Of String), strCurrentCondition, boolCanceled)
            End Try
            mvarCachedPropertyNames = New List(Of String)
            For Each xmlNode As XmlNode In xmlDoc.SelectNodes("//@PropertyName | //PropertyName")
                If xmlNode.InnerText <> "" AndAlso Not mvarCachedPropertyNames.Contains(xmlNode.InnerText) Then mvarCachedPropertyNames.Add(xmlNode.InnerText)
            Next
        End If
        Return ShowEditor(mvarCachedPropertyNames, strCurrentCondition, boolCanceled)
    End Function

    Private Function ShowEditor(ByVal lstNames As List(Of String), ByVal strCurrentCondition As String, ByRef boolCanceled As Boolean) As String
        lbxPropertyNames.Items.AddRange(lstNames.ToArray())
        txtCondition.Text = strCurrentCondition
        boolCanceled = (ShowDialog() <> System.Windows.Forms.DialogResult.OK)
        If boolCanceled Then Return strCurrentCondition
        Return txtCondition.Text.Trim
    End Function

    Private Sub lbxPropertyNames_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxPropertyNames.DoubleClick
        If lbxPropertyNames.SelectedItem Is Nothing Then Exit Sub
        txtCondition.SelectedText = CStr(lbxPropertyNames.SelectedItem)
        txtCondition.Focus()
    End Sub

End Class
