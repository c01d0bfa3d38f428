' Adds small members to several classes: overloads that forward to simpler forms, a few plain
' properties, a cache reset for the system catalog, an owner-draw switch for the tree, and two
' user name helpers built from other user fields.
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Qt.UI.Tree

' Members the studio program (006) uses on classes of this assembly.

Namespace Prometheus
    Partial Public Class VeltaLiaPrometheus
        ''' <summary>Drops the cached system catalog, so the next use reads it again.</summary>
        Public Shared Sub ResetSystemCatalog()
            ' Only the shared field is cleared; a catalog a caller already holds stays as it was.
            mvarSystemCatalog = Nothing
        End Sub
    End Class
End Namespace

Namespace UI.Application
    Partial Public Class VeltaLiaListView
        Public Sub SortByColumn(ByVal intColumnIndex As Integer, ByVal boolAscending As Boolean)
            SortByColumn(intColumnIndex)
        End Sub
    End Class

    Partial Public Class VeltaLiaMenuManager
        Public Property SelectAllMenuItem As ToolStripMenuItem
    End Class
End Namespace

Namespace UI.Toolbox
    Partial Public Class VeltaLiaToolboxManager
        Public Property PropertyTabManager As VeltaLiaPropertyTabManager
    End Class
End Namespace

Namespace UI.Tree
    Partial Public Class VeltaLiaTreeView
        ''' <summary>Whether the tree draws its own node text.</summary>
        Public Property EnableOwnerDraw As Boolean
            Get
                ' Any mode other than Normal counts as owner draw, so OwnerDrawAll also reads as
                ' True. Setting True always picks OwnerDrawText.
                Return DrawMode <> TreeViewDrawMode.Normal
            End Get
            Set(value As Boolean)
                DrawMode = If(value, TreeViewDrawMode.OwnerDrawText, TreeViewDrawMode.Normal)
            End Set
        End Property
    End Class
End Namespace

Namespace UI.Clapton
    Partial Public Class VeltaLiaFormClapton
        Public Sub Initialize()
            ClaptonAccount.LoadLocally()
        End Sub

        Public Function CheckLicense(ByVal boolCheckWithServer As Boolean, ByRef strError As String) As VeltaLiaClaptonStatus
            Return CheckLicense(boolCheckWithServer)
        End Function
    End Class

    Partial Public Class VeltaLiaFormCustomerAccounts
        Public Function Initialize(cn As SwDbConnection, cnTransaction As SwDbConnection) As String
            ' Forwards to the parameterless Initialize and returns its error string.
            Return Initialize()
        End Function
    End Class
End Namespace

Partial Public Class VeltaLiaCheckedFlatButton
    ''' <summary>A checked button stays checked when clicked; another button of its group unchecks it.</summary>
    Public Property ActAsRadioButton As Boolean
End Class

Partial Public Class VeltaLiaEstimateModel
    Public Sub Initialize(boolReadOnly As Boolean)
        Initialize()
    End Sub
End Class

Partial Public Class VeltaLiaProgressForm
    Public Sub Initialize(ByVal boolShowSecondaryProgress As Boolean, ByVal boolShowCancel As Boolean)
        Initialize(boolShowSecondaryProgress)
    End Sub
End Class

Partial Public Class VeltaLiaFormProjectGroups
    Public Sub Initialize(ByVal listServerProjects As VeltaLiaProjectList, ByRef strError As String)
        Initialize(listServerProjects)
    End Sub
End Class

Partial Public Class VeltaLiaFormAddProjectToGroups
    Public Sub Initialize(ByVal qtProject As VeltaLiaProject, ByVal listServerProjects As VeltaLiaProjectList, ByRef strError As String)
        Initialize(qtProject, listServerProjects)
    End Sub
End Class

Partial Public Class VeltaLiaUserNode
    ''' <summary>Parts database administrators are the IT administrators.</summary>
    Public ReadOnly Property PartsDbAdmin As Dx.VeltaLiaDxBoolean
        Get
            ' Reads the IT admin flag, so both properties always agree.
            Return IsITAdmin
        End Get
    End Property

    Public ReadOnly Property FirstAndLastName As String
        Get
            ' Trimming drops the joining space when a name part is empty: "" and "Smith" give
            ' "Smith".
            Return (FirstName.Value & " " & LastName.Value).Trim
        End Get
    End Property
End Class

Namespace UI.PropertyTabs
    Partial Public Class VeltaLiaPropertyTabManager
        ''' <summary>Raised when SetCurrentNode has shown another node.</summary>
        Public Event CurrentNodeChanged As EventHandler
    End Class
End Namespace

