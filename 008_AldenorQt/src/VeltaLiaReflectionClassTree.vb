' Builds a tree of reflection wrappers for a base type and all of its exported subclasses, then
' shows it in a TreeView or renders it as one HTML report. CreateClassTree must run first, because
' it sets BaseClass, which the display and report methods start from. Both the TreeView loading
' and the report walk the ChildClasses links depth-first, visiting each parent before its
' children.
Imports System.Reflection


Public Class VeltaLiaReflectionClassTree
    Public BaseClass As VeltaLiaReflectionClass

    Public Shared Function CreateClassTree(ByVal typeBase As Type, ByVal mlExceptions As Global.Aldenor.Types.SwMessageCollection) As VeltaLiaReflectionClassTree
        Dim listAssemblies As New List(Of Assembly)
        listAssemblies.Add(typeBase.Assembly)
        Return CreateClassTree(typeBase, listAssemblies, mlExceptions)
    End Function

    ''' <summary>
    ''' First gathers the base and every exported type in the given assemblies that derives from it
    ''' at any depth. Then it links each to the entry for its direct BaseType. A class whose direct
    ''' parent is not in the list, such as a non-exported intermediate class, is logged to
    ''' mlExceptions and left unlinked, so it cannot be reached from BaseClass. Children keep the
    ''' assembly order and the export order.
    ''' </summary>
    Public Shared Function CreateClassTree(ByVal typeBase As Type, ByVal listAssemblies As List(Of System.Reflection.Assembly), ByVal mlExceptions As Global.Aldenor.Types.SwMessageCollection) As VeltaLiaReflectionClassTree
        Dim tree As New VeltaLiaReflectionClassTree()

        tree.BaseClass = New VeltaLiaReflectionClass(typeBase)
        Dim list As New VeltaLiaReflectionClassList
        list.Add(tree.BaseClass)

        'Build a flat list of all classes
        For Each assemble As System.Reflection.Assembly In listAssemblies
            For Each exportedType As Type In assemble.GetExportedTypes()
                If exportedType.IsSubclassOf(typeBase) Then
                    list.Add(New VeltaLiaReflectionClass(exportedType))
                End If
            Next
        Next
        'arrange them into a tree
        For Each classx As VeltaLiaReflectionClass In list
            If classx.Type Is typeBase Then Continue For
            Dim typeParent As Type = classx.Type.BaseType
            Dim classParent As VeltaLiaReflectionClass = list.FindByType(typeParent)
            If classParent Is Nothing Then
                mlExceptions.AddMessage("Unable to find class '" & typeParent.FullName & "', parent of '" & classx.Type.FullName & "'", Global.Aldenor.Types.SwMessageType.Exception, 0, 0)
                Continue For
            End If
            classParent.ChildClasses.Add(classx)
            classx.ParentClass = classParent
        Next

        Return tree
    End Function

    Public Sub PopulateTreeView(ByVal tvTree As TreeView)
        tvTree.BeginUpdate()
        tvTree.Nodes.Clear()

        Dim tn As New VeltaLiaReflectionClassTreeViewNode(BaseClass)
        tvTree.Nodes.Add(tn)
        'recursive loading to maintain parent / child order
        PopulateTreeView(tn)

        tvTree.EndUpdate()
    End Sub

    Private Sub PopulateTreeView(ByVal tn As VeltaLiaReflectionClassTreeViewNode)
        For Each childClass As VeltaLiaReflectionClass In tn.ReflectionClass.ChildClasses
            Dim tnChild As New VeltaLiaReflectionClassTreeViewNode(childClass)
            tn.Nodes.Add(tnChild)
            PopulateTreeView(tnChild)
        Next
    End Sub

    Public Function CreateHtmlReport(ByVal intFlags As VeltaLiaReflectionClass.CreateReportFlags) As String
        Return CreateHtmlReport(BaseClass, intFlags)
    End Function

    ''' <summary>
    ''' Joins this class's section with each child's section, recursively, giving a pre-order
    ''' listing of the subtree.
    ''' </summary>
    Public Function CreateHtmlReport(ByVal c As VeltaLiaReflectionClass, ByVal intFlags As VeltaLiaReflectionClass.CreateReportFlags) As String
        Dim sb As New System.Text.StringBuilder()
        sb.Append(c.CreateHtmlReport(intFlags))
        For Each cChild As VeltaLiaReflectionClass In c.ChildClasses
            sb.Append(CreateHtmlReport(cChild, intFlags))
        Next
        Return sb.ToString()
    End Function
End Class
