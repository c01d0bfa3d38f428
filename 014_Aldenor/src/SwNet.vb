''' <summary>Contains information about a specific Data Default LanguageProvider/driver provided by ADO.Net and OleDB.
''' Default information is available without a connection to a database and fully describe sql syntax with a minimum of properties.
''' Some additional information may be available in a fully connected Data Provider.
''' Sum objects which returns this information 'SwDb<NetProvider>' derived from SwDbNet included ...
''' - to return additional information about their specific NetProvider/driver
''' -  to return specific properties about the specific connection of the Data Provider.
''' </summary>
Public Class SwDbNetProviderPropertyInfo

	Public Property IsUsed() As Boolean
		Get
			Return mvarIsUsed
		End Get
		Set(ByVal value As Boolean)
			mvarIsUsed = value
		End Set
	End Property
	Public Property Caption() As String
		Set(ByVal value As String)
			mvarCaption = value
			' Only a non-empty value marks the property as used. Empty or Nothing leaves IsUsed
			' unchanged, so it is never cleared here.
			If value <> "" Then Me.IsUsed = True
		End Set
		Get
			Return mvarCaption
		End Get
	End Property
	Public Property HelpText() As String
		Set(ByVal value As String)
			mvarHelpText = value
			If value <> "" Then Me.IsUsed = True
		End Set
		Get
			Return mvarHelpText
		End Get
	End Property
	Dim mvarIsUsed As Boolean
	Dim mvarCaption As String
	Dim mvarHelpText As String

End Class

''' <summary>Contains information about a specific Data Default LanguageProvider/driver provided by ADO.Net and OleDB.
''' Default information is available without a connection to a database and fully describe sql syntax with a minimum of properties.
''' Sum objects which returns this information 'SwDb<NetProvider>' derived from SwDbNet included ...
''' - to return additional information about their specific NetProvider/driver
''' -  to return specific properties about the specific connection of the Data Provider.
''' </summary>
Public Class SwDbNetProviderInfo
	Public Property Name() As String
	Public Property NetProvider() As SwDbNetProvider
	Public Property BaseNetProvider() As SwDbBaseNetProvider
	Public Property Caption() As String
	Public Property Description() As String
	Public Property Panel() As String
	Public Property IsReadOnly() As Boolean
	Public Property OleDbProvider() As String
	Public Property MaxTableNameSize() As Integer
		Get
			' Comparing an Integer to Nothing means comparing it to zero, so zero stands for "not
			' set" and reads back as 64. A missing maxtablenamesize attribute therefore gives 64,
			' and 0 can never be read back.
			If mvarMaxTableNameSize = Nothing Then
				Return 64
			Else
				Return mvarMaxTableNameSize
			End If
		End Get
		Set(value As Integer)
			mvarMaxTableNameSize = value
		End Set
	End Property
	Public Property SqlSyntax() As SwDbNetProviderSqlSyntax
	Public Property DataSourcePropertyInfo() As New SwDbNetProviderPropertyInfo
	Public Property DatabasePropertyInfo() As New SwDbNetProviderPropertyInfo

	Public Overrides Function ToString() As String
		Return Caption
	End Function
	Public Shared Function GetProviderInfoArray(Optional ByRef strError As String = "") As SwDbNetProviderInfo()

		' A failed load leaves the cache as Nothing, so the next call tries to load again. Once
		' the list is cached, strError is not touched.
		If mNetProviderInfoArray Is Nothing Then
			mNetProviderInfoArray = LoadArray(strError)
			If strError <> "" Then Return Nothing
		End If
		Return mNetProviderInfoArray

	End Function
	Public Shared Function GetProviderInfo(ByVal strNetProviderName As String) As SwDbNetProviderInfo
		Dim arySwDbNetProviderInfo As SwDbNetProviderInfo() = GetProviderInfoArray()
		' Enum.Parse is case-sensitive. An unknown name, an enum value outside the array, or a
		' failed load all end in the Catch and return Nothing.
		Try
			Dim netProvider As SwDbNetProvider = CType([Enum].Parse(GetType(SwDbNetProvider), strNetProviderName), SwDbNetProvider)
			Return arySwDbNetProviderInfo(netProvider)
		Catch ex As Exception
			Return Nothing
		End Try
	End Function
	Public Shared Function GetProviderInfo(ByVal netProvider As SwDbNetProvider) As SwDbNetProviderInfo
		Dim arySwDbNetProviderInfo As SwDbNetProviderInfo() = GetProviderInfoArray()
		Try
			Return arySwDbNetProviderInfo(netProvider)

		Catch ex As Exception
			Return Nothing
		End Try


	End Function
	Private Shared Function LoadXml(ByVal xmlProvider As Xml.XmlElement) As SwDbNetProviderInfo
		Dim providerInfo As New SwDbNetProviderInfo

		providerInfo.Name = Aldenor.Xml.SwXml.GetAttributeValue(xmlProvider, "name", "")
		providerInfo.Caption = Aldenor.Xml.SwXml.GetAttributeValue(xmlProvider, "caption", "")
		providerInfo.Description = Aldenor.Xml.SwXml.GetAttributeValue(xmlProvider, "description", "")
		providerInfo.Panel = Aldenor.Xml.SwXml.GetAttributeValue(xmlProvider, "panel", "")
		providerInfo.OleDbProvider = Aldenor.Xml.SwXml.GetAttributeValue(xmlProvider, "oledbprovider", "")
		providerInfo.MaxTableNameSize = Aldenor.Xml.SwXml.GetAttributeInteger(xmlProvider, "maxtablenamesize", 0, False)

		Dim strBaseNetProvider As String = Aldenor.Xml.SwXml.GetAttributeValue(xmlProvider, "basenetprovider", "")
		' Each value is parsed in its own Try, so an unknown or missing basenetprovider gives None
		' for the base only, and only an unknown name puts the entry in the None slot.
		Try
			providerInfo.NetProvider = CType([Enum].Parse(GetType(SwDbNetProvider), providerInfo.Name), SwDbNetProvider)
		Catch ex As Exception
			providerInfo.NetProvider = SwDbNetProvider.None
		End Try
		Try
			providerInfo.BaseNetProvider = CType([Enum].Parse(GetType(SwDbBaseNetProvider), strBaseNetProvider), SwDbBaseNetProvider)

		Catch ex As Exception
			providerInfo.BaseNetProvider = SwDbBaseNetProvider.None
		End Try

		Dim strSqlSyntax As String = Aldenor.Xml.SwXml.GetAttributeValue(xmlProvider, "sqlsyntax", "")
		' A missing or unrecognised sqlsyntax leaves the provider at Unknown.
		If strSqlSyntax <> String.Empty Then


			Try
				providerInfo.SqlSyntax = CType([Enum].Parse(GetType(SwDbNetProviderSqlSyntax), strSqlSyntax), SwDbNetProviderSqlSyntax)
			Catch ex As Exception
				providerInfo.SqlSyntax = SwDbNetProviderSqlSyntax.Unknown
			End Try
		Else
			providerInfo.SqlSyntax = SwDbNetProviderSqlSyntax.Unknown
		End If
		providerInfo.DataSourcePropertyInfo.Caption = Aldenor.Xml.SwXml.GetAttributeValue(xmlProvider, "datasource-caption", "")
		providerInfo.DataSourcePropertyInfo.HelpText = Aldenor.Xml.SwXml.GetAttributeValue(xmlProvider, "datasource-helptext", "")
		providerInfo.DatabasePropertyInfo.Caption = Aldenor.Xml.SwXml.GetAttributeValue(xmlProvider, "database-caption", "")
		providerInfo.DatabasePropertyInfo.HelpText = Aldenor.Xml.SwXml.GetAttributeValue(xmlProvider, "database-helptext", "")
		Return providerInfo

	End Function
	Private Shared Function LoadXmlArray(ByVal xmlProviders As Xml.XmlElement, ByRef strError As String) As SwDbNetProviderInfo()
		' There are eighteen slots, indexed by the numeric SwDbNetProvider value. Providers absent
		' from the XML leave Nothing in their slot, and a later element with the same name
		' replaces an earlier one.
		Dim prs(17) As SwDbNetProviderInfo

		Dim xmlProvider As Xml.XmlElement
		For Each xmlProvider In xmlProviders.ChildNodes
			' Element names are matched without regard to case, and other elements are skipped.
			Select Case LCase(xmlProvider.Name)
				Case "provider"
					Dim providerInfo As SwDbNetProviderInfo = LoadXml(xmlProvider)
					prs(providerInfo.NetProvider) = providerInfo
			End Select
		Next


		Return prs

	End Function
	Private Shared Function LoadArray(ByRef strError As String) As SwDbNetProviderInfo()
		Dim xmlDoc As Xml.XmlDocument = Aldenor.Types.SwReflection.GetAssemblyResourceAsXmlDocument(Reflection.Assembly.GetExecutingAssembly, "SwDbNetProviders.xml", strError)
		If strError <> "" Then Return Nothing

		Return LoadXmlArray(xmlDoc.DocumentElement, strError)

	End Function
	Private Shared mNetProviderInfoArray() As SwDbNetProviderInfo

	Public Shared Function GetBaseNetProvider(ByVal netProvider As SwDbNetProvider) As SwDbBaseNetProvider
		Dim strError As String = ""
		Dim arySwDbNetProviderInfo As SwDbNetProviderInfo() = GetProviderInfoArray(strError)
		' A provider with no entry in the list, or a failed load, maps to None.
		If arySwDbNetProviderInfo Is Nothing OrElse arySwDbNetProviderInfo(netProvider) Is Nothing Then Return SwDbBaseNetProvider.None
		Return arySwDbNetProviderInfo(netProvider).BaseNetProvider
	End Function
	Private mvarName As String
	Private mvarNetProvider As SwDbNetProvider
	Private mvarBaseNetProvider As SwDbBaseNetProvider
	Private mvarCaption As String
	Private mvarDescription As String
	Private mvarPanel As String
	Private mvarIsReadOnly As Boolean
	Private mvarOleDbProvider As String
	Private mvarMaxTableNameSize As Integer
	Private mvarSqlSyntax As SwDbNetProviderSqlSyntax
	Private mvarDataSourcePropertyInfo As SwDbNetProviderPropertyInfo
	Private mvarDatabasePropertyInfo As SwDbNetProviderPropertyInfo
End Class
