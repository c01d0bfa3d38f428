' A WinForms NumericUpDown whose range and start value come from Double arguments and whose
' enabled state can follow a DsUcCheckbox. Assigning EnablerCheckBox hooks EnableMe to that box's
' CheckStateChanged. EnableMe sets Enabled from Checked when the sender's name prefix before "_"
' equals EnablerID.
Option Explicit On
Option Strict On
''' <summary>
''' Datenblatt: NumericUpDown
''' </summary>
''' <remarks>Funk Sternadresse, Liste-IDs, Funk Broadcast-ID, Funk Gruppen-ID, Funk Verbindungs-GUID, Übertragungsgeschw. 2 - 88, Sendedauer, Pausenzeit</remarks>
Public Class DsUcNumericUpDown
    Inherits NumericUpDown
    Implements IDsUcControl

    Private mvarID As String = String.Empty
    Private mvarEnablerID As String = String.Empty
    Private WithEvents mvarEnablerCheckBox As DsUcCheckbox

    ''' <summary>
    ''' This property stays empty until assigned, because the constructor's ID only shapes Name.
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


    ''' <summary>
    ''' Minimum, Maximum and Value are set in this order because NumericUpDown rejects a Value
    ''' outside Minimum..Maximum with an ArgumentOutOfRangeException. For example, 2, 88, 10 gives a
    ''' range of 2 to 88 starting at 10, while a default of 100 would throw. CDec converts each
    ''' Double to Decimal. Width is assigned as given, with no &gt; 0 check.
    ''' </summary>
    Public Sub New(ID As String, ByVal NameSuffix As String, ByVal Minimum As Double, ByVal Maximum As Double, ByVal DefaultValue As Double, Optional ByVal Width As Integer = 100, Optional ByVal Anchor As AnchorStyles = AnchorStyles.Left)
        With Me
            .Name = String.Format("{0}_{1}", ID, NameSuffix)
            .Minimum = CDec(Minimum)
            .Maximum = CDec(Maximum)
            .Value = CDec(DefaultValue)
            .Width = Width
            .Anchor = Anchor
        End With
    End Sub


    ''' <summary>
    ''' A sender named "N4_chk" yields "N4". Any other EnablerID leaves Enabled untouched, and
    ''' "N_4_chk" would compare only "N".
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
