' Wraps one node type found by reflection and links it to its parent and child wrappers, so a node
' class hierarchy can be described. The wrapper creates an instance of the type to read its node
' property set, then compares it against an instance of the parent class so that each class shows
' only what it adds. The same three listings (node properties, public methods and .NET properties)
' feed both the ListView filling, which walks up the ParentClass chain, and the HTML report chosen
' by CreateReportFlags. ParentClass and ChildClasses are set by
' VeltaLiaReflectionClassTree.CreateClassTree.
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Projects

Public Class VeltaLiaReflectionClass
    Public Type As Type

    Public ParentClass As VeltaLiaReflectionClass
    Public ChildClasses As New VeltaLiaReflectionClassList

    Public Sub New(ByVal type As Type)
        Me.Type = type
    End Sub

    ''' <summary>
    ''' These are bit flags that can be combined with Or, and CreateHtmlReport tests each one with
    ''' And. All sets the low 16 bits, so it includes every listed flag.
    ''' </summary>
    Public Enum CreateReportFlags As Integer
        None = 0
        IncludeQtProperties = 1
        IncludePublicMethods = 2
        InlcudeNetProperties = 4

        All = 65535
    End Enum

    ''' <summary>
    ''' Creates an instance of the wrapped type, preferring a parameterless constructor and falling
    ''' back to one that takes a VeltaLiaProject. Returns Nothing with strError set when neither
    ''' constructor exists or construction throws.
    ''' </summary>
    Public Function GetInstance(ByRef strError As String) As VeltaLiaNode
        Try
            Dim ctor As Reflection.ConstructorInfo
            Dim ctorParams() As Object
            ctor = Type.GetConstructor(Type.EmptyTypes)
            ctorParams = New Object() {}

            If ctor Is Nothing Then '<- because all of our nodes need a Project passed into the constructor
                Dim paramTypes() As Type
                paramTypes = New Type() {GetType(VeltaLiaProject)}
                ' The project argument is passed as Nothing, so a New(VeltaLiaProject) constructor
                ' must cope with a null project here.
                ctorParams = New Object() {Nothing}
                ctor = Type.GetConstructor(paramTypes)
                If ctor Is Nothing Then
                    strError = "No New() or New(QtProject) constructor available for '" & Type.FullName & "'"
                    Return Nothing
                End If
            End If

            Dim objNode As VeltaLiaNode
            ' CType throws if the created object is not a VeltaLiaNode. The Catch below turns that
            ' into strError.
            objNode = CType(ctor.Invoke(Reflection.BindingFlags.CreateInstance, Nothing, ctorParams, Nothing), VeltaLiaNode)
            Return objNode

        Catch ex As Exception
            strError = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Lists the node properties this class adds beyond its parent by building one instance of each
    ''' and skipping any property name already in the parent's set. DxType is the runtime type of
    ''' each property's current value. Returns Nothing, with strError set, if either instance cannot
    ''' be built. A class with no parent lists all of its properties.
    ''' </summary>
    Public Function GetExclusiveQtProperties(ByRef strError As String) As VeltaLiaReflectionPropertyList
        Dim list As New VeltaLiaReflectionPropertyList
        Dim qtnode, qtnodeParent As VeltaLiaNode

        qtnode = GetInstance(strError)
        If qtnode Is Nothing Then Return Nothing

        Dim propsParent As VeltaLiaNodePropertySet = Nothing
        If ParentClass IsNot Nothing Then
            qtnodeParent = ParentClass.GetInstance(strError)
            If qtnodeParent Is Nothing Then Return Nothing
            propsParent = qtnodeParent.NodeProperties
        End If

        For Each prop As VeltaLiaNodeProperty In qtnode.NodeProperties.Values
            If propsParent IsNot Nothing AndAlso propsParent.ContainsKey(prop.PropertyDefintion.PropertyName) Then Continue For
            list.Add(New VeltaLiaReflectionProperty(prop.PropertyDefintion, prop.PropertyValue.GetType))
        Next

        Return list
    End Function

    ''' <summary>
    ''' Fills the list from this class up through each ancestor. Each class gets a white-on-blue
    ''' header row with its name, followed by its exclusive node properties, with the VeltaLiaDx
    ''' prefix removed from the type name. Stops at the first class whose properties cannot be read,
    ''' leaving that class's header row in place.
    ''' </summary>
    Public Sub PopulateListViewWithQtProperties(ByVal lv As ListView, ByRef strError As String)
        lv.BeginUpdate()
        lv.Items.Clear()
        Dim c As VeltaLiaReflectionClass = Me
        While c IsNot Nothing
            Dim lvi As ListViewItem = lv.Items.Add(c.Type.Name)
            lvi.ForeColor = Color.White
            lvi.BackColor = Color.DodgerBlue
            Dim props As VeltaLiaReflectionPropertyList = c.GetExclusiveQtProperties(strError)
            If props Is Nothing Then Exit While
            For Each prop As VeltaLiaReflectionProperty In props
                lvi = lv.Items.Add(prop.PropertyDefinition.PropertyName)
                lvi.SubItems.Add(Global.Aldenor.Types.SwString.StrEnsureNoPrefix(prop.DxType.Name, "VeltaLiaDx"))
                lvi.SubItems.Add(prop.PropertyDefinition.PropertyLabel)
            Next
            c = c.ParentClass
        End While
        lv.EndUpdate()
    End Sub

    ''' <summary>
    ''' Keeps only public methods declared on this exact type, so inherited ones are dropped.
    ''' Property and event accessors are skipped by their set_, get_, add_ and remove_ name
    ''' prefixes. The result is sorted by name.
    ''' </summary>
    Public Function GetExclusivePublicMethods() As List(Of Reflection.MethodInfo)
        Dim mlist As New List(Of Reflection.MethodInfo)
        For Each enumMethod As Reflection.MethodInfo In Type.GetMethods
            If enumMethod.DeclaringType IsNot Type Then Continue For
            If enumMethod.Name.StartsWith("set_") OrElse enumMethod.Name.StartsWith("get_") OrElse enumMethod.Name.StartsWith("add_") OrElse enumMethod.Name.StartsWith("remove_") Then Continue For
            mlist.Add(enumMethod)
        Next
        mlist.Sort(AddressOf MethodNameComparer)
        Return mlist
    End Function

    ''' <summary>
    ''' Orders methods by name, culture-aware and case-sensitive, and serves as the Sort comparison.
    ''' </summary>
    Public Function MethodNameComparer(ByVal m1 As Reflection.MethodInfo, ByVal m2 As Reflection.MethodInfo) As Int32
        Return String.Compare(m1.Name, m2.Name)
    End Function

    ''' <summary>
    ''' Uses the same ancestor walk as the node-property listing and shows each method name with its
    ''' full signature.
    ''' </summary>
    Public Sub PopulateListViewWithPublicMethods(ByVal lv As ListView, ByRef strError As String)
        lv.BeginUpdate()
        lv.Items.Clear()
        Dim c As VeltaLiaReflectionClass = Me
        While c IsNot Nothing
            Dim lvi As ListViewItem = lv.Items.Add(c.Type.Name)
            lvi.ForeColor = Color.White
            lvi.BackColor = Color.DodgerBlue
            Dim methods As List(Of Reflection.MethodInfo) = c.GetExclusivePublicMethods()
            If methods Is Nothing Then Exit While
            For Each m As Reflection.MethodInfo In methods
                lvi = lv.Items.Add(m.Name)
                lvi.SubItems.Add(m.ToString())
            Next
            c = c.ParentClass
        End While
        lv.EndUpdate()
    End Sub

    ''' <summary>
    ''' Returns the public properties declared on this exact type, minus any whose name is also a
    ''' key in the node property set of a fresh instance, so node properties exposed as .NET
    ''' properties are not listed twice. Returns Nothing when the instance cannot be built.
    ''' </summary>
    Public Function GetExclusiveDotNetProperties(ByRef strError As String) As List(Of Reflection.PropertyInfo)
        Dim mlist As New List(Of Reflection.PropertyInfo)
        Dim qtnode As VeltaLiaNode

        qtnode = GetInstance(strError)
        If qtnode Is Nothing Then Return Nothing

        For Each prop As Reflection.PropertyInfo In Type.GetProperties
            If prop.DeclaringType IsNot Type Then Continue For
            If qtnode.NodeProperties.ContainsKey(prop.Name) Then Continue For
            mlist.Add(prop)
        Next

        mlist.Sort(AddressOf PropertyNameComparer)
        Return mlist
    End Function

    Public Function PropertyNameComparer(ByVal p1 As Reflection.PropertyInfo, ByVal p2 As Reflection.PropertyInfo) As Int32
        Return String.Compare(p1.Name, p2.Name)
    End Function

    ''' <summary>
    ''' Uses the same ancestor walk to list the .NET properties, and stops at the first class that
    ''' cannot be instantiated.
    ''' </summary>
    Public Sub PopulateListViewWithDotNetProperties(ByVal lv As ListView, ByRef strError As String)
        lv.BeginUpdate()
        lv.Items.Clear()
        Dim c As VeltaLiaReflectionClass = Me
        While c IsNot Nothing
            Dim lvi As ListViewItem = lv.Items.Add(c.Type.Name)
            lvi.ForeColor = Color.White
            lvi.BackColor = Color.DodgerBlue
            Dim props As List(Of Reflection.PropertyInfo) = c.GetExclusiveDotNetProperties(strError)
            If props Is Nothing Then Exit While
            For Each p As Reflection.PropertyInfo In props
                lvi = lv.Items.Add(p.Name)
                lvi.SubItems.Add(p.ToString())
            Next
            c = c.ParentClass
        End While
        lv.EndUpdate()
    End Sub

    ''' <summary>
    ''' Builds one class section: a heading without the VeltaLia prefix, then the inheritance chain
    ''' indented 20px per level. Example: if C derives from B, which derives from A, then C sits at
    ''' 40px, B at 60px and A at 80px. Each enabled flag adds a table only when its list is
    ''' non-empty.
    ''' </summary>
    Public Function CreateHtmlReport(ByVal intFlags As CreateReportFlags) As String
        Dim strIgnore As String = String.Empty
        Dim sb As New System.Text.StringBuilder
        sb.Append("<h1>" & Global.Aldenor.Types.SwString.StrEnsureNoPrefix(Type.Name, "VeltaLia") & "</h1>")
        sb.Append("<div style='margin-left:20px'><b>Class</b></div>")
        Dim intMargin As Integer = 40
        Dim c As VeltaLiaReflectionClass = Me
        While c IsNot Nothing
            sb.Append("<div style='margin-left:" & intMargin.ToString() & "px'>" & c.Type.FullName & "</div>")
            c = c.ParentClass
            intMargin += 20
        End While
        If (CType(intFlags, Integer) And CreateReportFlags.IncludeQtProperties) > 0 Then
            Dim props As VeltaLiaReflectionPropertyList
            props = GetExclusiveQtProperties(String.Empty)
            ' If the instance cannot be built, the report so far is returned without the remaining
            ' sections or the closing page break.
            If props Is Nothing Then Return sb.ToString()
            If props.Count > 0 Then
                sb.Append("<h2>Node Properties</h2>")
                sb.Append("<table border='1' cellpadding='3'>")
                sb.Append("<tr><th>Property Name</th><th>DxType</th><th>Property Label</th></tr>")
                For Each p As VeltaLiaReflectionProperty In props
                    sb.Append("<tr>")
                    sb.Append("<td>" & p.PropertyDefinition.PropertyName & "</td>")
                    sb.Append("<td>" & Global.Aldenor.Types.SwString.StrEnsureNoPrefix(p.DxType.Name, "VeltaLiaDx") & "</td>")
                    sb.Append("<td>" & p.PropertyDefinition.PropertyLabel & "</td>")
                    sb.Append("</tr>")
                Next
                sb.Append("</table>")
            End If
        End If

        If (CType(intFlags, Integer) And CreateReportFlags.IncludePublicMethods) > 0 Then
            Dim methods As List(Of Reflection.MethodInfo)
            methods = GetExclusivePublicMethods()
            If methods Is Nothing Then Return sb.ToString()
            If methods.Count > 0 Then
                sb.Append("<h2>Public Methods</h2>")
                sb.Append("<table border='1' cellpadding='3'>")
                sb.Append("<tr><th>Method Name</th><th>Signature</th></tr>")
                For Each m As Reflection.MethodInfo In methods
                    sb.Append("<tr>")
                    sb.Append("<td>" & m.Name & "</td>")
                    sb.Append("<td>" & m.ToString() & "</td>")
                    sb.Append("</tr>")
                Next
                sb.Append("</table>")
            End If
        End If

        If (CType(intFlags, Integer) And CreateReportFlags.InlcudeNetProperties) > 0 Then
            Dim props As List(Of Reflection.PropertyInfo)
            props = GetExclusiveDotNetProperties(strIgnore)
            If props Is Nothing Then Return sb.ToString()
            If props.Count > 0 Then
                sb.Append("<h2>Public .NET Properties</h2>")
                sb.Append("<table border='1' cellpadding='3'>")
                sb.Append("<tr><th>Property Name</th><th>Signature</th></tr>")
                For Each p As Reflection.PropertyInfo In props
                    sb.Append("<tr>")
                    sb.Append("<td>" & p.Name & "</td>")
                    sb.Append("<td>" & p.ToString() & "</td>")
                    sb.Append("</tr>")
                Next
                sb.Append("</table>")
            End If
        End If

        ' Adds a page break after each class so that reports joined by the tree print one class
        ' per page.
        sb.Append("<p style='page-break-after:always'>&nbsp;</p>")
        Return sb.ToString()
    End Function
End Class
