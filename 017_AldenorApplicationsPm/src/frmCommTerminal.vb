Imports Microsoft.Win32
Imports System.Environment

#If Not PocketPC Then

Imports System.Data.OleDb

#End If

Imports Aldenor
Imports Aldenor.IO
Imports Aldenor.Security
Imports Aldenor.SwString

#If Not PocketPC Then

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCommTerminal
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Stays Nothing when the designer creates no components, which is why Dispose checks it before
  ''' use.
  ''' </summary>
  Private components As System.ComponentModel.IContainer
  Friend WithEvents txtTerminal As System.Windows.Forms.TextBox
  Friend WithEvents btnClearTerminalLog As System.Windows.Forms.Button
  Friend WithEvents txtByteToSend As System.Windows.Forms.TextBox
  Friend WithEvents btnSendByte As System.Windows.Forms.Button
  Friend WithEvents Label2 As System.Windows.Forms.Label
  ''' <summary>
  ''' A Windows Forms timer raises Tick on the UI thread, so its handler can update controls without
  ''' marshalling.
  ''' </summary>
  Friend WithEvents Timer1 As System.Windows.Forms.Timer
  Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
  Friend WithEvents tbpTerminal As System.Windows.Forms.TabPage
  Friend WithEvents tbpHexDump As System.Windows.Forms.TabPage
  Friend WithEvents lvHexOutput As HexDumpListView
  Friend WithEvents tbpActionLog As System.Windows.Forms.TabPage
  Friend WithEvents txtActionLog As System.Windows.Forms.TextBox
  Friend WithEvents btnGetBlockData As System.Windows.Forms.Button
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents txtUserName As System.Windows.Forms.TextBox
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents txtPassword As System.Windows.Forms.TextBox
  Friend WithEvents chkLogToHexDump As System.Windows.Forms.CheckBox
  Friend WithEvents btnLogOff As System.Windows.Forms.Button
  Friend WithEvents tbpBlockDumpLog As System.Windows.Forms.TabPage
  Friend WithEvents pbBlocks As System.Windows.Forms.ProgressBar
  Friend WithEvents txtCaptureLog As System.Windows.Forms.TextBox
  Friend WithEvents lblBlockCount As System.Windows.Forms.Label
  Friend WithEvents btnGetUserPass As System.Windows.Forms.Button
  Friend WithEvents btnReturnToMainMenu As System.Windows.Forms.Button
  Friend WithEvents btnStopMain As System.Windows.Forms.Button
  Friend WithEvents btnModemDial As System.Windows.Forms.Button
  Friend WithEvents tbpVt100 As System.Windows.Forms.TabPage
  Friend WithEvents lvVt100 As Vt100ListView
  Friend WithEvents btnSendLeftArrow As System.Windows.Forms.Button
  Friend WithEvents btnSendRightArrow As System.Windows.Forms.Button
  Friend WithEvents btnSendPlus As System.Windows.Forms.Button
  Friend WithEvents btnSendCR As System.Windows.Forms.Button
  Friend WithEvents btnSendEsc As System.Windows.Forms.Button
  Friend WithEvents txtSend As System.Windows.Forms.TextBox
  Friend WithEvents btnSend As System.Windows.Forms.Button
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents btnStopTerminal As System.Windows.Forms.Button
  Friend WithEvents btnSendUpArrow As System.Windows.Forms.Button
  Friend WithEvents btnSendDownArrow As System.Windows.Forms.Button
  Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
  Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuFileNew As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuOptionsCommunications As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuOptionsSepAdvanced As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents mnuOptionsAdvanced As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents btnClosePort As System.Windows.Forms.Button
  Friend WithEvents btnOpenPort As System.Windows.Forms.Button
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents lblTotalBlockCount As System.Windows.Forms.Label
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents lblCollectedBlockCount As System.Windows.Forms.Label
  Friend WithEvents grpDeviceInfo As System.Windows.Forms.GroupBox
  Friend WithEvents lblDeviceNumber As System.Windows.Forms.Label
  Friend WithEvents lblNetworkName As System.Windows.Forms.Label
  Friend WithEvents lblDeviceType As System.Windows.Forms.Label
  Friend WithEvents Label8 As System.Windows.Forms.Label
  Friend WithEvents Label9 As System.Windows.Forms.Label
  Friend WithEvents lblTimeRemaining As System.Windows.Forms.Label
  Friend WithEvents lblTimeElapsed As System.Windows.Forms.Label
  Friend WithEvents grpTime As System.Windows.Forms.GroupBox
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents mnuOptionsSepAdmin As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents mnuOptionsAdmin As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents chkDisconnectWhenDone As System.Windows.Forms.CheckBox
  Friend WithEvents grpStatus As System.Windows.Forms.GroupBox
  Friend WithEvents lblStatusVeoGroupsComplete As System.Windows.Forms.Label
  Friend WithEvents lblStatusBlocksComplete As System.Windows.Forms.Label
  Friend WithEvents lblStatusFileIsReady As System.Windows.Forms.Label
  Friend WithEvents mnuHelpUsersGuide As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator

  Private Const VersionCommUtility As Integer = 232
  Private mvarApplicationName As String = "Communications Terminal"
  Private mvarHelpAboutForm As Form
#If Not PocketPC Then
  Private mvarSerialPortParameters As New Aldenor.IO.SwSerialPortParameters ' Old way - can only store strings - will be obsolete
  Private mvarSavePath As String
  Private mvarSaveFileFullPath As String
  Private mvarAdminMode As Boolean
  Private mvarAdminCollectOnlyLabelBlocks As Boolean
#End If
  ''' <summary>
  ''' Starts at the zero value of TerminalStateValue until first assigned.
  ''' </summary>
  Private mvarTerminalState As TerminalStateValue
#If Not PocketPC Then
  ''' <summary>
  ''' Holds Date.MinValue until the first assignment, so any time span taken from it before then is
  ''' very large.
  ''' </summary>
  Private mvarLastByteReadAt As Date
  Private mvarCaptureLines As Boolean
#End If

  ''' <summary>
  ''' Created at declaration, so the list starts empty rather than Nothing.
  ''' </summary>
  Private mvarCapturedLines As New List(Of String)
  Private mvarCaptureBytes As Boolean
  ''' <summary>
  ''' ArrayList stores Object, so each item read back has to be cast to its real type.
  ''' </summary>
  Private mvarCapturedBytes As New ArrayList
#If Not PocketPC Then
  Private mvarBlockLogInfo As New PmAsdBlockLogInfo

  ''' <summary>
  ''' Like the other flags below, this starts as False until set.
  ''' </summary>
  Private mvarIsRunning As Boolean
  Private mvarAbort As Boolean
  ''' <summary>
  ''' Also Date.MinValue until set, so elapsed-time figures are only meaningful once it has been
  ''' assigned.
  ''' </summary>
  Private mvarTimeStart As Date
  Private mvarIsComplete As Boolean
  Private mvarIsBlocksComplete As Boolean
  Private mvarIsVeoGroupsComplete As Boolean

  ''' <summary>
  ''' Declared without WithEvents, so no Handles clause can bind to its events; handlers have to be
  ''' attached with AddHandler. It stays Nothing until a port object is assigned.
  ''' </summary>
  Private SerialPort1 As System.IO.Ports.SerialPort
#End If

  ''' <summary>
  ''' The WithEvents control fields stay Nothing until InitializeComponent assigns them, so no
  ''' control may be touched before that call.
  ''' </summary>
  Public Sub New()
    InitializeComponent()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

End Class

#End If
