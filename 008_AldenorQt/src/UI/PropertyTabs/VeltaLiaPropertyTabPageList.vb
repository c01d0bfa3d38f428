Namespace UI.PropertyTabs

#Region "   VeltaLiaPropertyTabDictionary"

    ''' <summary>
    ''' Implements a Dictionary with a string as key to a VeltaLiaPropertyTab object
    ''' This is used to hold the default 3 tabs: 
    ''' * Values
    ''' * Properties
    ''' * Help
    ''' </summary>
    ''' <remarks></remarks>
    Public Class VeltaLiaPropertyTabPageDictionary
        Inherits Dictionary(Of String, VeltaLiaPropertyTabPage)

    End Class

#End Region

#Region "   PropertyTabPageList"

    ''' <summary>
    '''Implements a property tab page list of VeltaLiaPropertyTabPage objects
    ''' </summary>
    ''' <remarks></remarks>
    Public Class VeltaLiaPropertyTabPageList
        Inherits List(Of VeltaLiaPropertyTabPage)

#Region "   Methods"

        ''' <summary>
        ''' Returns the VeltaLiaPropertyTabPage that corresponds to the given tab page name from this list. Null if it was not found.
        ''' </summary>
        ''' <param name="strTabName">Name of the tab page.</param>
        ''' <returns></returns>
        Public Function FindByTabName(ByVal strTabName As String) As VeltaLiaPropertyTabPage
            ' The comparison ignores case and the first match wins; a null name throws.
            strTabName = strTabName.ToLower
            Dim tabPage As VeltaLiaPropertyTabPage
            For Each tabPage In Me
                If tabPage.TabName.ToLower = strTabName Then
                    Return tabPage
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Add a user control based property tab page to the tab manager.
        ''' </summary>
        ''' <param name="strCacheKey"></param>
        ''' <param name="cachedTabPages"></param>
        ''' <param name="strTabPageName"></param>
        ''' <param name="uctType"></param>
        Public Function AddUctTabPage(ByVal strCacheKey As String, ByVal cachedTabPages As VeltaLiaPropertyTabPageDictionary, ByVal strTabPageName As String, ByVal uctType As Type, Optional ByVal intPosition As Integer = -1) As VeltaLiaPropertyTabPageUserControl

            Dim sdtpPage As VeltaLiaPropertyTabPageUserControl = Nothing

            ' A cached page is reused, so each cache key builds its user control once; the cached
            ' entry must be a user-control page or DirectCast throws.
            If cachedTabPages.ContainsKey(strCacheKey) Then
                sdtpPage = DirectCast(cachedTabPages(strCacheKey), VeltaLiaPropertyTabPageUserControl)
            Else
                'Create a new property window
                Dim uctCtor As System.Reflection.ConstructorInfo
                ' uctType needs a public parameterless constructor and must derive from
                ' VeltaLiaPropertyPageUserControl; otherwise the calls below fail.
                uctCtor = uctType.GetConstructor(Type.EmptyTypes)

                ' An empty argument array, matching the parameterless constructor.
                Dim intCtorArgs(-1) As Object
                Dim uctTabPage As VeltaLiaPropertyPageUserControl

                uctTabPage = DirectCast(uctCtor.Invoke(Reflection.BindingFlags.CreateInstance, Nothing, intCtorArgs, Nothing), VeltaLiaPropertyPageUserControl)

                sdtpPage = New VeltaLiaPropertyTabPageUserControl(uctTabPage)
                sdtpPage.TabName = strTabPageName
                sdtpPage.CacheKey = strCacheKey
                cachedTabPages.Add(strCacheKey, sdtpPage)
            End If

            ' Inserts when 0 <= intPosition <= Count and otherwise appends; with 3 pages, position
            ' 3 inserts at the end and 5 appends.
            If intPosition > -1 AndAlso Me.Count >= intPosition Then
                Me.Insert(intPosition, sdtpPage)
            Else
                Me.Add(sdtpPage)
            End If

            Return sdtpPage

        End Function

#End Region

    End Class

#End Region

End Namespace
