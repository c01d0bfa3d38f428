' Shows progress for a batch of reports on two bars: pbReports counts the reports and pbReport
' tracks the current one. A caller runs InitializeForMultiple once, then NextReport before each
' report, and sets Min, Max and Value for that report's steps. It polls Abort to stop; Cancel sets
' the flag and Reset clears it.
Imports System.Windows.Forms
Imports Aldenor.Windows.Forms

Public Class SwDseProgressForm

#Region "Public Methods"
	Public Sub InitializeForMultiple(ByVal intReportCount As Integer, Optional ByVal iconForTitleBar As Icon = Nothing)
		' Initialize
		pbReports.Visible = True
		pbReports.Maximum = intReportCount
		lblReportName.Text = "Generating Reports..."

		' Set window title bar icon
		If Not iconForTitleBar Is Nothing Then
			Me.Icon = iconForTitleBar
		End If
		' DoEvents lets the form repaint and handle a Cancel click while the caller's work keeps
		' the UI thread busy.
		Application.DoEvents()
	End Sub

	Public Sub NextReport(ByVal strReportName As String)
		lblReportName.Text = "Generating Report '" & strReportName & "'"
		Aldenor.Windows.Forms.SwProgressBar.IncrementValue(pbReports, 1)
		' The per-report bar restarts at zero, so each report's Value steps start from an empty
		' bar.
		pbReport.Value = 0
		Application.DoEvents()
	End Sub

	Public ReadOnly Property Abort As Boolean
		Get
			Return mboolAbort
		End Get
	End Property

	Public WriteOnly Property Min As Integer
		Set(ByVal value As Integer)
			pbReport.Minimum = value
		End Set
	End Property

	Public WriteOnly Property Max As Integer
		Set(ByVal value As Integer)
			pbReport.Maximum = value
		End Set
	End Property

	Public Property Value As Integer
		Get
			Return pbReport.Value
		End Get
		Set(ByVal value As Integer)
			pbReport.Value = value
			Application.DoEvents()
		End Set
	End Property
#End Region

#Region "Private Members"
	Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click
		mboolAbort = True
	End Sub

	Public Sub Reset()
		mboolAbort = False
	End Sub

	Private mboolAbort As Boolean

#End Region

End Class
