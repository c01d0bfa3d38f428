''' <summary>
''' Valve part-search form built on frmDsPartFindValve that presets its search options once the base
''' form finishes initializing.
''' </summary>
Public Class frmDsPartFindValveSchedule
    Inherits Aldenor.Applications.DesignerSuite.frmDsPartFindValve

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Handles the base form's InitializationComplete event, so these values replace whatever the
    ''' base set: it checks all three part-type options and clears the top and tested filters.
    ''' </summary>
    Private Sub frmDsPartFindValveSchedule_InitializationComplete(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.InitializationComplete
        optValveBodies.Checked = True
        optActuators.Checked = True
        optValveAssemblies.Checked = True
        chkTopParts.Checked = False
        chkTestedParts.Checked = False
    End Sub

End Class
