Imports Aldenor.Qt

Partial Public Class frmStudio
	Inherits System.Windows.Forms.Form
	Implements Aldenor.Qt.UI.Application.IVeltaLiaStudioForm

	#Region "Declarations"

	Private StatusBarShowPeaks As Boolean = False

	Private TzMenus As New List(Of ToolStripMenuItem)

	Private boolToolboxHidden As Boolean = False
	Private boolProjectHidden As Boolean = False
	Private boolNetworkHidden As Boolean = False

	Private intProjectPanelWidth As Integer = 0
	Private intToolboxPanelWidth As Integer = 0
	Private intNetworkPanelWidth As Integer = 0

	Private intPreviousViewState As Integer = 0

	Private intToolboxMinWidth As Integer = 150
	Private intSystemMinWidth As Integer = 170
	Private intNetworkMinWidth As Integer = 170

	Private StatusBarObjectCountError As Boolean = False

	''' <summary>
	''' Runs as a field initializer, so it executes before InitializeComponent in New. The interval
	''' is in seconds, from the "CheckConnectivityInterval" key of the "Application" section, with a
	''' default of 300. With that default, a form built at 10:00:00 first checks at 10:05:00.
	''' </summary>
	Private CheckConnectivityAt As DateTime = Now.AddSeconds(VeltaLiaGlobals.Current.IniFile.ReadInteger("Application", "CheckConnectivityInterval", 300))
	''' <summary>
	''' Fixed at one minute after construction and not read from the settings file.
	''' </summary>
	Private CheckVisioOleUpdateAs As DateTime = Now.AddMinutes(1)

	#End Region

	Public Sub New()
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' The Finally makes sure the base form is disposed even if disposing the components
		' throws.
		Try
			' When disposing is False, the call comes from the finalizer, so managed components
			' are left alone.
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

End Class
