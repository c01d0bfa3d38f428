' Stores an Integer through VeltaLiaDxPrimative and clamps every assignment to the minimum and
' maximum in the owning property's FormatInfo. Zero counts as empty.
Imports Aldenor.Qt.Dx.Editors
Namespace Dx
    Public Class VeltaLiaDxInteger : Inherits VeltaLiaDxPrimative(Of Integer)
#Region " New Functions"
        Public Sub New()
            MyBase.New(0)
            PrimitiveTypeName = "Integer"
        End Sub
        Public Sub New(ByVal initValue As Integer)
            MyBase.new(initValue)
            PrimitiveTypeName = "Integer"
        End Sub
#End Region

        Public Overrides Property Value() As Integer
            Get
                Return MyBase.Value
            End Get
            Set(ByVal value As Integer)
                ' The setter needs OwnerNodeProperty to be set. Clamping before the base setter
                ' means change detection compares the clamped number. With a range of 1 to 10,
                ' assigning 15 stores 10, and if 10 was already held, nothing changes.
                If value < OwnerNodeProperty.PropertyDefintion.FormatInfo.MinimumValue Then value = OwnerNodeProperty.PropertyDefintion.FormatInfo.MinimumValue
                If value > OwnerNodeProperty.PropertyDefintion.FormatInfo.MaximumValue Then value = OwnerNodeProperty.PropertyDefintion.FormatInfo.MaximumValue
                MyBase.Value = value
            End Set
        End Property

        Public Overrides Function GetEditor(ByVal boolReadOnly As Boolean) As VeltaLiaDxEditor
            Return New VeltaLiaDxIntegerEditor(Me, boolReadOnly)
        End Function

        Public Overrides Function IsEmptyValue() As Boolean
            ' A stored zero counts as empty, so a real value of 0 cannot be told apart from
            ' "unset".
            Return (Value = 0)
        End Function
        Public Overrides Function EmptyValue() As Aldenor.Qt.Dx.VeltaLiaDxBase
            Return New VeltaLiaDxInteger(0)
        End Function
    End Class
End Namespace
