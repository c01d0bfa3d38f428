''' <summary>
''' The DataSource Category is a duplicate of the DsPartsCategory and DsPartsCategoryList classes from the Smp2 DataSource
''' </summary>
Public Class VeltaLiaDsPartsCategory
    ''' <summary>
    ''' The raw stored name. FindByCategoryName matches it case-insensitively, and
    ''' CategoryNameFullPath joins it into paths.
    ''' </summary>
    Private mvarCategoryName As String = String.Empty
    Private mvarDisplayName As String = String.Empty
    ''' <summary>
    ''' Nothing for a top-level category, which ends the recursion in both full-path methods.
    ''' </summary>
    Private mvarParentCategory As VeltaLiaDsPartsCategory
    Private mvarSubCategories As New VeltaLiaDsPartsCategoryList
    Private mvarLaborFactors As Aldenor.Qt.Node.Parts.VeltaLiaLaborCodeFactorList = New Aldenor.Qt.Node.Parts.VeltaLiaLaborCodeFactorList
    ''' <summary>
    ''' Created lazily on the first read of EmptyCategory, with an empty name and no parent.
    ''' </summary>
    Private Shared mvarEmptyCategory As VeltaLiaDsPartsCategory
    Public Shared ReadOnly Property EmptyCategory( ) As VeltaLiaDsPartsCategory
        Get
            If mvarEmptyCategory Is Nothing Then
                mvarEmptyCategory = New VeltaLiaDsPartsCategory( String.Empty, Nothing )
            End If
            Return mvarEmptyCategory
        End Get
    End Property
    ''' <summary>
    ''' Compares by reference, so only the shared instance counts. Another category built with an
    ''' empty name does not. Before EmptyCategory is first read, the field is Nothing and this is
    ''' False for every instance.
    ''' </summary>
    Public ReadOnly Property IsEmptyCategory( ) As Boolean
        Get
            Return ( Me Is mvarEmptyCategory )
        End Get
    End Property
    Public Property CategoryName( ) As String
        Get
            Return mvarCategoryName
        End Get
        Set( ByVal Value As String )
            mvarCategoryName = Value
        End Set
    End Property
    Public Property DisplayName( ) As String
        Get
            ' With no explicit display name, the uncrammed category name is shown. Setting the
            ' display name back to empty brings back this fallback.
            If mvarDisplayName = String.Empty Then
                Return Aldenor.Types.SwString.StrUncram( mvarCategoryName )
            Else
                Return mvarDisplayName
            End If
        End Get
        Set( ByVal Value As String )
            mvarDisplayName = Value
        End Set
    End Property
    Public Property ParentCategory( ) As VeltaLiaDsPartsCategory
        Get
            Return mvarParentCategory
        End Get
        Set( ByVal Value As VeltaLiaDsPartsCategory )
            mvarParentCategory = Value
        End Set
    End Property
    Public ReadOnly Property SubCategories( ) As VeltaLiaDsPartsCategoryList
        Get
            Return mvarSubCategories
        End Get
    End Property
    ''' <summary>
    ''' Builds the path from the root down. For example, "Ball" under "Valves" with separator "."
    ''' gives "Valves.Ball". If the parent is the empty category, its empty path still gets the
    ''' separator, so the result is ".Ball".
    ''' </summary>
    Public Function CategoryNameFullPath( ByVal strSeparator As String ) As String
        If Me.IsEmptyCategory Then
            Return String.Empty
        End If

        Dim strPath As String = Me.CategoryName

        If Me.ParentCategory Is Nothing Then
            Return strPath
        End If

        strPath = Me.ParentCategory.CategoryNameFullPath( strSeparator ) & strSeparator & strPath
        Return strPath
    End Function
    Public Function DisplayNameFullPath( ByVal strSeparator As String ) As String
        If Me.IsEmptyCategory Then
            Return String.Empty
        End If

        Dim strPath As String = Me.DisplayName

        If Me.ParentCategory Is Nothing Then
            Return strPath
        End If

        strPath = Me.ParentCategory.DisplayNameFullPath( strSeparator ) & strSeparator & strPath
        Return strPath
    End Function
    ''' <summary>
    ''' Uses display names joined by "-&gt;", as in "Valves-&gt;Ball".
    ''' </summary>
    Public Overrides Function ToString( ) As String
        If Me.IsEmptyCategory Then
            Return String.Empty
        End If

        Return Me.DisplayNameFullPath( "->" )
    End Function
    Public Property LaborFactors( ) As Aldenor.Qt.Node.Parts.VeltaLiaLaborCodeFactorList
        Get
            Return mvarLaborFactors
        End Get
        Set( ByVal Value As Aldenor.Qt.Node.Parts.VeltaLiaLaborCodeFactorList )
            mvarLaborFactors = Value
        End Set
    End Property

    ''' <summary>
    ''' Points the child list's OwnerCategory at this category, so items that GetOrCreateCategory
    ''' adds to SubCategories get this category as their parent. The constructor does not add itself
    ''' to catParent's SubCategories, so callers must do that.
    ''' </summary>
    Public Sub New( ByVal strCategoryName As String, ByVal catParent As VeltaLiaDsPartsCategory )
        Me.CategoryName = strCategoryName
        Me.ParentCategory = catParent
        Me.SubCategories.OwnerCategory = Me
    End Sub

End Class
Public Class VeltaLiaDsPartsCategoryList
    Inherits System.Collections.Generic.List(Of VeltaLiaDsPartsCategory)
    Private mvarOwnerCategory As VeltaLiaDsPartsCategory
    ''' <summary>
    ''' The category that new items made by GetOrCreateCategory get as their parent. It stays
    ''' Nothing for a list not owned by a category, which makes such items top-level.
    ''' </summary>
    Public Property OwnerCategory( ) As VeltaLiaDsPartsCategory
        Get
            Return Me.mvarOwnerCategory
        End Get
        Set( ByVal value As VeltaLiaDsPartsCategory )
            Me.mvarOwnerCategory = value
        End Set
    End Property
    ''' <summary>
    ''' Compares lowercase forms, returns the first match, and returns Nothing when no name matches.
    ''' </summary>
    Public Function FindByCategoryName( ByVal strCategoryName As String ) As VeltaLiaDsPartsCategory
        For Each oCategory As VeltaLiaDsPartsCategory In Me
            If oCategory.CategoryName.ToLower = strCategoryName.ToLower Then
                Return oCategory
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Never returns Nothing. For "Valves.Ball", it finds or creates "Valves" in this list, then
    ''' recurses into Valves.SubCategories with "Ball". There it finds or creates "Ball", whose
    ''' parent comes from that list's OwnerCategory, which is Valves.
    ''' </summary>
    Public Function GetOrCreateCategory( ByVal strCategoryClass As String ) As VeltaLiaDsPartsCategory
        ' Recursively find the category represented by the category path, creating intermediate and ultimate category nodes
        ' to ensure that the function returns SOMETHING
        'This should never be used during the initialization of the category list
        If Not strCategoryClass.Contains( "." ) Then
            Dim oCategoryFound As VeltaLiaDsPartsCategory = Me.FindByCategoryName( strCategoryClass )
            If Not oCategoryFound Is Nothing Then
                Return oCategoryFound
            End If
            Dim oNewCategory As New VeltaLiaDsPartsCategory( strCategoryClass, Me.OwnerCategory )
            Me.Add( oNewCategory )
            Return oNewCategory
        End If
        ' Splits into the text before the "." (this level) and the text after it (the rest of the
        ' path).
        Dim strThisLevel As String = Aldenor.Types.SwString.StrLeftBeforeString( strCategoryClass, ".", "" )
        Dim strLowerLevels As String = Aldenor.Types.SwString.StrRightAfterString( strCategoryClass, "." )
        Dim oCategoryResult As VeltaLiaDsPartsCategory = Me.FindByCategoryName( strThisLevel )
        If oCategoryResult Is Nothing Then
            oCategoryResult = New VeltaLiaDsPartsCategory( strThisLevel, Me.OwnerCategory )
            Me.Add( oCategoryResult )
        End If

        Return oCategoryResult.SubCategories.GetOrCreateCategory( strLowerLevels )
    End Function
    ''' <summary>
    ''' Returns the deepest existing match instead of creating anything. Say only "Valves" and
    ''' "Ball" exist: "Valves.Ball.Flanged" returns Ball, because the lower call returns Nothing for
    ''' "Flanged" and this level's category is used instead. If "Valves" itself is missing, the
    ''' result is Nothing.
    ''' </summary>
    Public Function FindBestCategory( ByVal strCategoryClass As String ) As VeltaLiaDsPartsCategory
        ' Recursively find the best category represented by the category path.  it will return Nothing
        ' if the full class is not found at the lowest level
        If Not strCategoryClass.Contains( "." ) Then
            Dim oCategoryFound As VeltaLiaDsPartsCategory = Me.FindByCategoryName( strCategoryClass )
            If Not oCategoryFound Is Nothing Then
                Return oCategoryFound
            End If
            Return Nothing
        End If
        Dim strThisLevel As String = Aldenor.Types.SwString.StrLeftBeforeString( strCategoryClass, ".", "" )
        Dim strLowerLevels As String = Aldenor.Types.SwString.StrRightAfterString( strCategoryClass, "." )
        Dim oCategoryFoundAtThisLevel As VeltaLiaDsPartsCategory = Me.FindByCategoryName( strThisLevel )
        If oCategoryFoundAtThisLevel Is Nothing Then
            Return Nothing
        End If

        Dim oCategoryFoundAtLowerLevel As VeltaLiaDsPartsCategory = oCategoryFoundAtThisLevel.SubCategories.FindBestCategory( strLowerLevels )
        If oCategoryFoundAtLowerLevel Is Nothing Then
            Return oCategoryFoundAtThisLevel
        Else
            Return oCategoryFoundAtLowerLevel
        End If
    End Function
End Class
