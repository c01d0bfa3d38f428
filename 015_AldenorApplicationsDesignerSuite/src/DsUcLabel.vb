' An auto-sized WinForms label named "ID_NameSuffix" that satisfies IDsUcControl. It stores an
' enabler ID and check box like its sibling controls, while its enabled state is changed through
' IsEnabled. MyWidth reads and writes Width directly.
Option Explicit On
Option Strict On
Public Class DsUcLabel
    Inherits Label
    Implements IDsUcControl

    Private mvarID As String = String.Empty
    Private mvarEnablerID As String = String.Empty
    Private WithEvents mvarEnablerCheckBox As DsUcCheckbox


    ''' <summary>
    ''' The constructor's ID argument only builds Name, so this property stays empty until it is
    ''' set.
    ''' </summary>
    Public Property ID() As String Implements IDsUcControl.ID
        Set(ByVal value As String)
            mvarID = value
        End Set
        Get
            Return mvarID
        End Get
    End Property

    Public WriteOnly Property EnablerID() As String Implements IDsUcControl.EnablerID
        Set(ByVal value As String)
            mvarEnablerID = value
        End Set
    End Property

    Public Property EnablerCheckBox As DsUcCheckbox Implements IDsUcControl.EnablerCheckBox
        Set(ByVal value As DsUcCheckbox)
            mvarEnablerCheckBox = value
        End Set
        Get
            Return mvarEnablerCheckBox
        End Get
    End Property


    ''' <summary>
    ''' This property is write-only, so callers cannot read the state back through the interface and
    ''' must read Enabled instead.
    ''' </summary>
    Public WriteOnly Property IsEnabled() As Boolean Implements IDsUcControl.IsEnabled
        Set(value As Boolean)
            Me.Enabled = value
        End Set
    End Property

    Public Property MyWidth As Integer Implements IDsUcControl.MyWidth
        Set(value As Integer)
            Me.Width = value
        End Set
        Get
            Return Me.Width
        End Get
    End Property

    ''' <summary>
    ''' AutoSize makes the label size itself to its Text. For ID "L3" and suffix "lbl", Name is
    ''' "L3_lbl".
    ''' </summary>
    Public Sub New(ByVal ID As String, ByVal NameSuffix As String, ByVal Text As String, ByVal Anchor As AnchorStyles)
        With Me
            .Name = String.Format("{0}_{1}", ID, NameSuffix)
            .Text = Text
            .Anchor = Anchor
            .AutoSize = True
        End With
    End Sub


End Class
