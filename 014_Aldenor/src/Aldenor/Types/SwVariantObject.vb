Namespace Aldenor.Types

    ''' <summary>
    ''' An object that expressions reach as "name.Member(args)". Members are the named values in
    ''' MemberValues unless a subclass supplies them in GetMember.
    ''' </summary>
    Public Class SwVariantObject

        Private mcollMemberValues As New SwVariantCollection

        Public ReadOnly Property MemberValues As SwVariantCollection
            Get
                Return mcollMemberValues
            End Get
        End Property

        Public Overridable Function GetMember(strMemberName As String, Optional params As SwVariantCollection = Nothing) As SwVariant
            Dim swvValue As SwVariant = mcollMemberValues(strMemberName)
            If swvValue Is Nothing Then Return New SwVariant(SwVariantType.Error, "Unknown member '" & strMemberName & "'")
            Return swvValue.Clone
        End Function

    End Class

End Namespace
