' Base class for the property editors. Each subclass builds its control in RenderProperty and
' returns pnlContainer, which holds that control and lblStar, the shared dirty marker. IsDirty
' drives the marker's visibility and raises PropertyChanged. Subclasses raise SuggestApplyChanges,
' on Enter in the editors shown, to ask the host to apply changes. ValidateProperty and
' SaveProperty return an error text that is empty when there is none.
Namespace Dx.Editors
Public MustInherit Class VeltaLiaDxEditor

#Region "Private Access Levels: Variables"
  Private mvarIsDirty As Boolean = False
  Private mvarDirtyString As String = "•"
  Private mvarDirtyColor As Color = Color.Blue
  Protected lblStar As New Label
  Protected pnlContainer As New Panel

#End Region

#Region "Public Access Levels: Properties"

  Public Overloads MustOverride ReadOnly Property PropertyName() As String

  Public Overloads Property IsDirty() As Boolean
    Get
      Return mvarIsDirty
    End Get
    Set(ByVal Value As Boolean)
      mvarIsDirty = Value
      lblStar.Visible = Value
      ' Resetting the colour here also clears the red that a failed validation sets in the Boolean
      ' editor.
      lblStar.ForeColor = DirtyColor
      ' PropertyChanged is raised only when the editor becomes dirty, never when it is cleaned.
      If mvarIsDirty Then RaisePropertyChanged()
    End Set
  End Property

  Public Property DirtyString() As String
    Get
      Return mvarDirtyString
    End Get
    Set(ByVal Value As String)
      mvarDirtyString = Value
    End Set
  End Property

  Public Property DirtyColor() As Color
    Get
      Return mvarDirtyColor
    End Get
    Set(ByVal Value As Color)
      mvarDirtyColor = Value
    End Set
  End Property

#End Region

#Region "Functions"
  Public MustOverride Function RenderProperty() As Control
  Public MustOverride Function SaveProperty() As String
  Public MustOverride Function ValidateProperty() As String

#End Region

#Region "Events"

#Region "PropertyChanged Event"
  Public Delegate Sub PropertyChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)

  Public Event PropertyChanged As PropertyChangedEventHandler

  Protected Sub RaisePropertyChanged()
    RaiseEvent PropertyChanged(Me, New EventArgs())
  End Sub

#End Region

#Region "SuggestApplyChanges"
  Public Event SuggestApplyChanges As SuggestApplyChangesEventHandler

  Protected Sub RaiseSuggestApplyChanges()
    RaiseEvent SuggestApplyChanges(Me, New EventArgs())
  End Sub
Public Delegate Sub SuggestApplyChangesEventHandler(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#End Region

#Region "Subs"

  ''' <summary>
  ''' DirtyString and DirtyColor are read once here, so a later change to DirtyString never reaches
  ''' the marker. The marker starts hidden until IsDirty is set True.
  ''' </summary>
  Protected Sub InitializeLabel()
    lblStar.ForeColor = Me.DirtyColor
    lblStar.Text = Me.DirtyString
    lblStar.TextAlign = ContentAlignment.MiddleLeft
    lblStar.Visible = False
    Dim boldFont As Font = New Font(lblStar.Font, FontStyle.Bold)
    lblStar.Font = boldFont
  End Sub

#End Region

End Class
End Namespace
