' Shows a project's checkout state on a property page and lets the user act on it.
' LoadPageFromNode reads CheckoutStatus from the node's ParentProject, fills the three text boxes
' and, for each of the three handled statuses, enables exactly one of the check-in, check-out and
' override buttons. Each button handler calls one node or project operation that returns an error
' message, empty on success, and shows any non-empty message in an error box. Saving writes
' nothing and validation always passes.
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.Application

Namespace UI.Node.Projects
Public Class VeltaLiaTabPageUctProjectProperties
    Inherits PropertyTabs.VeltaLiaPropertyPageUserControl

    ''' <summary>
    ''' Gives a typed view of the base QtNode; the getter casts the base value, so it throws if the
    ''' base holds a node of another type.
    ''' </summary>
    Public Shadows Property QtNode() As VeltaLiaProjectContainerNode
        Get
            Return CType(MyBase.QtNode, VeltaLiaProjectContainerNode)
        End Get
        Set(ByVal value As VeltaLiaProjectContainerNode)
            MyBase.QtNode = value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string; a status outside the three cases leaves the fields and buttons as
    ''' they were.
    ''' </summary>
    Public Overrides Function LoadPageFromNode() As String
        Dim sTemp As String = String.Empty

        With Me.QtNode.ParentProject
            Select Case .CheckoutStatus
                ' The current user holds the checkout, so only check-in is offered.
                Case VeltaLiaProjectCheckoutStatus.CheckedOutMe
                    Me.txtCheckoutStatus.Text = "Checked Out To Me"
                    Me.txtCheckedOutTo.Text = .CheckoutUserName
                    Me.txtCheckoutDate.Text = .CheckoutDate.ToString
                    Me.btnCheckin.Enabled = True
                    Me.btnCheckout.Enabled = False
                    Me.btnOverrideCheckout.Enabled = False


                ' Another user holds it, so override is the only enabled action.
                Case VeltaLiaProjectCheckoutStatus.CheckedOutOther
                    Me.txtCheckoutStatus.Text = "Checked Out To Someone Else"
                    Me.txtCheckedOutTo.Text = .CheckoutUserName
                    Me.txtCheckoutDate.Text = .CheckoutDate.ToString
                    Me.btnCheckin.Enabled = False
                    Me.btnCheckout.Enabled = False
                    Me.btnOverrideCheckout.Enabled = True

                ' The date and user fields are cleared so no stale holder from a previous load
                ' stays visible.
                Case VeltaLiaProjectCheckoutStatus.NotCheckedOut
                    Me.txtCheckoutStatus.Text = "Not Checked Out"
                    Me.txtCheckedOutTo.Text = ""
                    Me.txtCheckoutDate.Text = ""
                    Me.btnCheckin.Enabled = False
                    Me.btnCheckout.Enabled = True
                    Me.btnOverrideCheckout.Enabled = False

            End Select

        End With

        Return sTemp
    End Function

    ''' <summary>
    ''' Writes nothing back to the node and reports no error.
    ''' </summary>
    Public Overrides Function SavePageToNode() As String
        Return String.Empty
    End Function

    Public Overrides Function ValidatePage() As Boolean
        'Default to true.
        Return True
    End Function

    ''' <summary>
    ''' The page is not reloaded here, so the status fields keep their old values until
    ''' LoadPageFromNode runs again.
    ''' </summary>
    Private Sub btnCheckout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckout.Click
        Dim sTemp As String = QtNode.CheckOutProject()
        If sTemp <> String.Empty Then
            VeltaLiaMessageBox.ShowError(sTemp)
        End If
    End Sub

    Private Sub btnCheckin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckin.Click
        Dim sTemp As String = QtNode.CheckInProject()
        If sTemp <> String.Empty Then
            VeltaLiaMessageBox.ShowError(sTemp)
        End If
    End Sub

    Private Sub ReloadProject()
        QtNode.ParentProject.ReloadProject()
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one reloads the project even when the override returned an
    ''' error.
    ''' </summary>
    Private Sub btnOverrideCheckout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOverrideCheckout.Click
        Dim sTemp As String = QtNode.ParentProject.OverrideCheckout()
        If sTemp <> String.Empty Then
            VeltaLiaMessageBox.ShowError(sTemp)
        End If

        ReloadProject()
    End Sub

    Private Sub btnUploadChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUploadChanges.Click
        Dim sTemp As String = QtNode.UploadChanges()
        If sTemp <> String.Empty Then
            VeltaLiaMessageBox.ShowError(sTemp)
        End If
    End Sub

    Private Sub btnGetLatest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetLatest.Click
        Dim sTemp As String = QtNode.DownloadAllFiles()
        If sTemp <> String.Empty Then
            VeltaLiaMessageBox.ShowError(sTemp)
        End If
    End Sub
End Class
End Namespace
