' Holds a lazily created, borderless SwForm shared by all instances; apart from that, the class
' only forwards its constructors to VeltaLiaDxBase.
Imports Aldenor.Windows.Forms
Imports Aldenor.Forms
Imports Aldenor.Qt.Node.Property

Namespace Dx
Public Class VeltaLiaDxTextArea
    Inherits VeltaLiaDxBase

#Region "Member variables"


    ''' <summary>
    ''' Shared, so every instance sees the same form.
    ''' </summary>
    Private Shared mvarStaticFormTextArea As SwForm
#End Region


#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal parentnodeproperty As VeltaLiaNodeProperty)
        MyBase.New(parentnodeproperty)
    End Sub

    Public Sub New(ByVal parentnodeproperty As VeltaLiaNodeProperty, ByVal dxeditortype As EditorTypes, ByVal showagain As Boolean)
        MyBase.New(parentnodeproperty, dxeditortype, showagain)
    End Sub

    Public Sub New(ByVal parentnodeproperty As VeltaLiaNodeProperty, ByVal dxeditortype As EditorTypes)
        MyBase.New(parentnodeproperty, dxeditortype)
    End Sub


#End Region

#Region "Shared Methods"

    Private Shared Sub CreateStaticFormTextArea()

        ' Only the first call creates the form; later calls find it already set and reuse it.
        If mvarStaticFormTextArea Is Nothing Then
            mvarStaticFormTextArea = New SwForm()
            mvarStaticFormTextArea.FormBorderStyle = FormBorderStyle.None

        End If

    End Sub

#End Region

End Class
End Namespace
