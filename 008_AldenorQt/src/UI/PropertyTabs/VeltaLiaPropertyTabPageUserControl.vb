Namespace UI.PropertyTabs

    ''' <summary>
    ''' Implements a property tab page that hosts a user control.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class VeltaLiaPropertyTabPageUserControl
        Inherits VeltaLiaPropertyTabPage


#Region "   Internal Declarations"

        ''' <summary>
        ''' Every override forwards to this control; without one, each returns a neutral result
        ''' (empty message, not dirty, valid, nothing hidden), but ConfirmSave returns False.
        ''' </summary>
        Private mvarUserControl As VeltaLiaPropertyPageUserControl
#End Region

#Region "   Properties"

        ''' <summary>
        ''' Gets or sets the user control corresponding to this tab page.
        ''' </summary>
        ''' <value>The user control.</value>
        Public Property UserControl() As VeltaLiaPropertyPageUserControl
            Get
                Return mvarUserControl
            End Get
            Set(ByVal value As VeltaLiaPropertyPageUserControl)
                ' The field is set even to Nothing, but the tab page is only cleared for a
                ' non-null value, so the earlier control then stays displayed.
                mvarUserControl = value
                If Not value Is Nothing Then
                    ' Clearing keeps one hosted control at a time; Controls.Clear does not dispose
                    ' the removed controls.
                    Me.TabPage.Controls.Clear()
                    Me.TabPage.Controls.Add(value)
                    ' Gets the current node now; later changes reach it through OnQtNodeChanged.
                    value.QtNode = Me.QtNode
                    value.Dock = DockStyle.Fill
                End If
            End Set
        End Property

#End Region

#Region "   Constructors"

        ''' <summary>
        ''' Default Constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructor. Sets the user control.
        ''' </summary>
        ''' <param name="userControl">User control.</param>
        Public Sub New(ByVal userControl As VeltaLiaPropertyPageUserControl)
            MyBase.New()
            ' Goes through the setter so the control is placed on the tab page that MyBase.New
            ' made available.
            Me.UserControl = userControl
        End Sub

#End Region

#Region "   Methods"

        ''' <summary>
        ''' Implement this method to perform these actions when the QtNode is changed.
        ''' </summary>
        Public Overrides Sub OnQtNodeChanged()
            If Me.UserControl Is Nothing Then Exit Sub
            Me.UserControl.QtNode = Me.QtNode
        End Sub

        ''' <summary>
        ''' Implement this method to perform these actions when the TabPage is created (inserted into the SubTabControl.
        ''' </summary>
        ''' <returns>Error message, if any.</returns>
        Public Overrides Function CreatePage() As String
            Return MyBase.CreatePage()
        End Function

        ''' <summary>
        ''' Implement this method to display the QtNode in the TabPage.
        ''' </summary>
        ''' <returns>Error message, if any.</returns>
        Public Overrides Function LoadPageFromNode() As String
            If Me.UserControl Is Nothing Then Return String.Empty
            Return Me.UserControl.LoadPageFromNode
        End Function

        ''' <summary>
        ''' Implement this method to return True when the TabPage has been altered by the user.
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function IsPageDirty() As Boolean
            If Me.UserControl Is Nothing Then Return False
            Return Me.UserControl.IsPageDirty
        End Function

        ''' <summary>
        ''' Implement this method to validate the elements on the TabPage before saving to the database.
        ''' </summary>
        ''' <returns>True when the page is valid.</returns>
        Public Overrides Function ValidatePage() As Boolean
            If Me.UserControl Is Nothing Then Return True
            Return Me.UserControl.ValidatePage
        End Function

        ''' <summary>
        ''' Implement this method to confirm the saving of the TabPage to the database.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function ConfirmSave() As Boolean
            If Me.UserControl Is Nothing Then Return False
            Return Me.UserControl.ConfirmSave
        End Function

        ''' <summary>
        ''' Implement this method to save the TabPage to the database.
        ''' </summary>
        ''' <returns>Returns the error message, if any.</returns>
        Public Overrides Function SavePageToNode() As String
            If Me.UserControl Is Nothing Then Return String.Empty
            Return Me.UserControl.SavePageToNode
        End Function

        ''' <summary>
        ''' Hides the current user control.
        ''' </summary>
        Public Overrides Sub HidePage()
            If Me.UserControl Is Nothing Then Exit Sub
            Me.UserControl.HideControl()
        End Sub


#End Region
    End Class
End Namespace
