Option Strict On
Option Explicit On
Option Infer Off

Imports System.Windows.Forms

''' <summary>
''' Lets callers reach the project TreeView without a reference to the concrete form type.
''' </summary>
Public Interface IProjectExplorerForm

  ''' <summary>
  ''' Exposes the TreeView used to display the key file names 
  ''' </summary>
  ''' <remarks>This is used by the key file menu code</remarks>
  ReadOnly Property ProjectTreeView() As System.Windows.Forms.TreeView

End Interface
