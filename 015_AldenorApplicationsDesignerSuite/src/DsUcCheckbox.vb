' A WinForms check box that can both drive other controls and be driven by one. Its name is built
' as "ID_NameSuffix". When the DsUcCheckbox assigned through EnablerCheckBox changes its check
' state, EnableMe compares that sender's name prefix with the stored EnablerID and copies Checked
' into Enabled. The link works only when both EnablerCheckBox and EnablerID are set.
Option Explicit On
Option Strict On
''' <summary>
''' Datenblatt: Checkbox
''' </summary>
''' <remarks>Zielsteuerung: Checkbox "Übernehmen", Checkboxen in Gruppenblock und Texterlaubnis</remarks>
Public Class DsUcCheckbox
    Inherits CheckBox
    Implements IDsUcControl

    Private mvarID As String = String.Empty
    Private mvarEnablerID As String = String.Empty
    ''' <summary>
    ''' Because this is a WithEvents field, assigning a box attaches EnableMe to that box's
    ''' CheckStateChanged and detaches it from the previous box, and Nothing leaves no handler
    ''' attached.
    ''' </summary>
    Private WithEvents mvarEnablerCheckBox As DsUcCheckbox
    ''' <summary>
    ''' The constructor uses its ID argument only to build Name, so this property stays empty until
    ''' it is assigned.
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

    Public Sub New()
        'leerer Constructor für Visual Studio Designer
    End Sub

    ''' <summary>
    ''' Width &lt;= 0 keeps the control's default width. For ID "A12" and suffix "chk", Name becomes
    ''' "A12_chk".
    ''' </summary>
    Public Sub New(ByVal ID As String, ByVal NameSuffix As String, ByVal Text As String, ByVal Checked As Boolean, ByVal CheckAlign As ContentAlignment, Optional ByVal Width As Integer = 75, Optional ByVal Anchor As AnchorStyles = AnchorStyles.None)

        With Me
            .Text = Text
            .Checked = Checked
            .Name = String.Format("{0}_{1}", ID, NameSuffix)
            .CheckAlign = CheckAlign
            .Anchor = Anchor
            .AutoSize = True
            If Width > 0 Then
                .Width = Width
            End If
        End With
    End Sub

    ''' <summary>
    ''' Only the text before the first "_" of the sender's name counts: "A12_chk" gives "A12", and
    ''' "A_12_chk" gives just "A". Equals compares ordinally, so case matters. Assigning an enabler
    ''' does not copy its current state, and Enabled follows only from the enabler's next change.
    ''' </summary>
    Public Sub EnableMe(ByVal sender As Object, ByVal e As EventArgs) Handles mvarEnablerCheckBox.CheckStateChanged
        Dim chkEnabler As CheckBox = DirectCast(sender, CheckBox)

        Dim EnablerControlName As String = String.Empty
        Dim arr() As String = chkEnabler.Name.Split("_"c)
        EnablerControlName = arr(0)

        If (mvarEnablerID.Equals(EnablerControlName)) Then
            Me.Enabled = chkEnabler.Checked
        End If
    End Sub
End Class
