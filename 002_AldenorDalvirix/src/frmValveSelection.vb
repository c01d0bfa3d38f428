''' <summary>
''' Builds a side-by-side comparison of candidate valves from a set of data rows and closes as soon
''' as the user picks one. Initialize lays out a table with one radio-button column per row, headed
''' by its manufacturer part number, and one labelled row per property whose values differ between
''' the rows. Every radio button is wired to opt_Changed, which closes the form once a button
''' becomes checked. The caller then reads SelectedPartNumber. Each Initialize call appends more
''' buttons to RadioButtons.
''' </summary>
Public Class frmValveSelection

    Private mvarRadioButtons As New List(Of RadioButton)

    Public Property RadioButtons() As List(Of RadioButton)
        Get
            Return mvarRadioButtons
        End Get
        Set(ByVal Value As List(Of RadioButton))
            mvarRadioButtons = Value
        End Set
    End Property

    ''' <summary>
    ''' Gives the Name of the first checked button, which Initialize sets to the part number. Gives
    ''' an empty string when nothing is checked, for example if the form was closed without a
    ''' choice.
    ''' </summary>
    Public ReadOnly Property SelectedPartNumber() As String
        Get
            For Each sw As RadioButton In RadioButtons
                If sw.Checked Then
                    Return sw.Name
                End If
            Next
            Return String.Empty
        End Get
    End Property

    Public Sub Initialize(ByVal rows() As DataRow)
        Dim uniqueProperties As List(Of String) = GetUniqueProperties(rows)

        Dim t As New TableLayoutPanel
        t.CellBorderStyle = TableLayoutPanelCellBorderStyle.Inset

        ' Row 0 holds the part-number headers, so three differing properties give four rows.
        ' Column 0 holds the property labels, so two candidate rows give three columns.
        t.RowCount = uniqueProperties.Count + 1
        t.RowStyles.Add(New RowStyle(SizeType.AutoSize))

        t.ColumnCount = rows.Length + 1
        t.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))

        t.AutoSize = True

        Dim r As Integer = 1

        For Each row As DataRow In rows

            Dim partNumber As String = Aldenor.Data.SwDataRow.GetStringValue(row, "MfgPartNumber", "", "")

            Dim rad As New RadioButton
            rad.Name = partNumber
            rad.Dock = DockStyle.Fill
            rad.CheckAlign = ContentAlignment.TopCenter
            rad.Text = partNumber
            rad.TextAlign = ContentAlignment.BottomCenter
            rad.Font = New Font(rad.Font, FontStyle.Bold)
            rad.AutoSize = True
            AddHandler rad.CheckedChanged, AddressOf Me.opt_Changed
            Me.RadioButtons.Add(rad)

            t.Controls.Add(rad, r, 0)
            r += 1
        Next

        Dim c As Integer = 1
        For Each strProperty As String In uniqueProperties

            Dim label As Label = CreateLabel(Aldenor.Types.SwString.StrUncram(strProperty).Replace("Valve ", ""), True)
            t.Controls.Add(label, 0, c)

            Dim lut As Aldenor.Dalvirix.Data.LookUpTable = Aldenor.Dalvirix.Data.LookUpTableDictionary.FindLookUpTable(strProperty)

            r = 1
            For Each row As DataRow In rows
                ' A companion column named after the property plus "Text" takes priority.
                ' Otherwise a non-empty raw value is looked up by integer in the property's lookup
                ' table, and the raw text stays when no entry matches.
                Dim strValue As String = row(strProperty).ToString

                ' If text exists use it
                If row.Table.Columns.Contains(strProperty + "Text") Then
                    strValue = Aldenor.Data.SwDataRow.GetStringValue(row, strProperty + "Text", "", "")

                    ' Try lut
                ElseIf Not lut Is Nothing AndAlso strValue <> "" Then
                    If Not lut.FindByValue(CInt(strValue)) Is Nothing Then
                        strValue = lut.FindByValue(CInt(strValue)).DefaultDisplayText
                    End If
                End If


                Dim l As Label = CreateLabel(strValue, False)
                t.Controls.Add(l, r, c)

                r += 1
            Next
            c += 1
        Next

        Me.Controls.Add(t)
        t.Location = New Point(5, 5)

        ' Set size
        Me.Width = t.Width + 20
        ' The form is sized from the table's dimensions plus fixed margins.
        Me.Height = t.Height + 43
    End Sub

    Private Function CreateLabel(ByVal strText As String, ByVal boolBold As Boolean) As Label
        Dim l As New Label
        l.Text = strText
        l.Dock = DockStyle.Fill
        l.TextAlign = ContentAlignment.MiddleCenter

        If boolBold Then l.Font = New Font(l.Font, FontStyle.Bold)

        Return l
    End Function

    Private Function GetUniqueProperties(ByVal rows() As DataRow) As List(Of String)

        Dim rv As New List(Of String)
        ' Reads the column list from the first row's table, so rows must be non-empty and share
        ' that schema.
        For Each col As DataColumn In rows(0).Table.Columns
            If col.ColumnName = "MfgPartNumber" OrElse _
               col.ColumnName = "ActuatorSignals" OrElse _
               col.ColumnName = "ValveDatasheet" Then

            ElseIf col.ColumnName.EndsWith("Text") Then

            Else
                ' Loop through and determine uniqueness of values
                Dim vals As New List(Of String)
                For Each row As DataRow In rows
                    Dim strValue As String = row(col.ColumnName).ToString
                    If Not vals.Contains(strValue) Then
                        vals.Add(strValue)
                    End If
                Next

                ' If unique values > 1 add to value
                If vals.Count > 1 Then
                    rv.Add(col.ColumnName)
                End If

            End If
        Next


        Return rv
    End Function

    Private Sub opt_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim r As RadioButton = DirectCast(sender, RadioButton)
        ' CheckedChanged also fires on the button being unchecked, so only the newly selected
        ' button closes the form.
        If r.Checked Then
            Me.Close()
        End If
    End Sub

End Class
