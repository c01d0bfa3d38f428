' Holds fixed spacings for block shapes and the Visio custom property cell names for title-block
' fields. Revision cells are numbered by formula rather than listed.
Namespace PmToBeMoved

    Public Class PmVisioBlockShape
        Public Const TopMargin As Double = 1 / 4
        Public Const BottomMargin As Double = 0.13
        Public Const AttributeSpacing As Double = 0.1
    End Class

    Public Class PmVisioShapeCellNames
        Public Class TitleBlock
            Public Const Flag As String = "Prop.B99"
            Public Const PageNumber As String = "Prop.B1"
            Public Const PageCount As String = "Prop.B2"
            Public Const PageSystem As String = "Prop.B22"
            Public Const ProjectName As String = "Prop.B9"
            Public Const ProjectNumber As String = "Prop.B10"
            Public Const Architect As String = "Prop.B24"
            Public Const Engineer As String = "Prop.B25"
            Public Const Contractor As String = "Prop.B26"
            Public Const Address1 As String = "Prop.B21"
            Public Const Address2 As String = "Prop.B23"
            Public Const DesignedBy As String = "Prop.B5"
            Public Const SoftwareBy As String = "Prop.B4"
            Public Const CheckedBy As String = "Prop.B7"
            Public Const DesignedDate As String = "Prop.B6"
            Public Const SoftwareDate As String = "Prop.B27"
            Public Const CheckedDate As String = "Prop.B8"
            Public Const FileName As String = "Prop.B3"

            ''' <summary>
            ''' Each revision takes two consecutive property numbers, date then note. Revision 1
            ''' gives Prop.B11 and Prop.B12, and revision 2 gives Prop.B13 and Prop.B14.
            ''' </summary>
            Public Shared Function RevisionDate(ByVal intRevision As Integer) As String
                Return "Prop.B" & CStr(9 + 2 * intRevision)
            End Function

            ''' <summary>
            ''' Always one above RevisionDate for the same revision number.
            ''' </summary>
            Public Shared Function RevisionNote(ByVal intRevision As Integer) As String
                Return "Prop.B" & CStr(10 + 2 * intRevision)
            End Function

        End Class
    End Class

End Namespace
