' Defines a property tab page whose CreatePage fills the page's tab with a ListView docked to fill
' it, and reports no error.
Namespace UI.PropertyTabs
    Public Class VeltaLiaPropertyTabPageFiles
        Inherits VeltaLiaPropertyTabPage

#Region "   Internal Declarations"

        Private mvarFileList As ListView

#End Region

#Region "   Methods"

        ''' <summary>
        ''' Creates the page.
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function CreatePage() As String
            mvarFileList = New ListView
            mvarFileList.Dock = DockStyle.Fill
            Me.TabPage.Controls.Add(mvarFileList)

            ' An empty string means creation produced no error message.
            Return String.Empty
        End Function


#End Region

    End Class
End Namespace
