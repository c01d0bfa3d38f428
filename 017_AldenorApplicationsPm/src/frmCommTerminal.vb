' Holds the fields and lifecycle code of a Windows Forms window, compiled only when PocketPC is
' not defined: it keeps serial-port settings, save paths, terminal state, line and byte capture
' buffers, and run, abort and completion flags, builds its controls on construction, and releases
' its component container on disposal.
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

  Private components As System.ComponentModel.IContainer

  Private mvarApplicationName As String = "Communications Terminal"
  Private mvarHelpAboutForm As Form
#If Not PocketPC Then
  Private mvarSerialPortParameters As New Aldenor.IO.SwSerialPortParameters ' Old way - can only store strings - will be obsolete
  Private mvarSavePath As String
  Private mvarSaveFileFullPath As String
  Private mvarAdminMode As Boolean
  Private mvarAdminCollectOnlyLabelBlocks As Boolean
#End If
  Private mvarTerminalState As TerminalStateValue
#If Not PocketPC Then
  Private mvarLastByteReadAt As Date
  Private mvarCaptureLines As Boolean
#End If

  ''' <summary>
  ''' Both capture collections are created with the form, so code that uses them never finds
  ''' Nothing, even before any capture starts.
  ''' </summary>
  Private mvarCapturedLines As New List(Of String)
  Private mvarCaptureBytes As Boolean
  Private mvarCapturedBytes As New ArrayList
#If Not PocketPC Then
  Private mvarBlockLogInfo As New PmAsdBlockLogInfo

  Private mvarIsRunning As Boolean
  Private mvarAbort As Boolean
  Private mvarTimeStart As Date
  Private mvarIsComplete As Boolean
  Private mvarIsBlocksComplete As Boolean
  Private mvarIsVeoGroupsComplete As Boolean

  Private SerialPort1 As TcpSerialPort
#End If

  Public Sub New()
    InitializeComponent()
  End Sub

  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' Components are released only on an explicit Dispose, not from the finalizer, and only when
    ' the container was created.
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    ' The base form is disposed on every call, whichever branch ran above.
    MyBase.Dispose(disposing)
  End Sub

End Class

#End If
