' Keeps a collection of report data sources, found by name regardless of case, and resolves field
' codes and expressions against them. The Add methods register tables, views or tables loaded on
' demand, each replacing any entry of the same name. FindByDataSourceName is the lookup used by
' the other members: it tries the exact name, can then try an underscore-prefixed name, and
' finally asks GetDataSourceCallback. NR_EvaluateComplexFieldCode parses and caches an expression,
' then fills its identifiers through NR_GetDataFieldValue, which tries the current row, the two
' extra-value stores, the Header and Globals sources and GetDataValueCallback in turn. The
' NR_GetFieldCodeValue methods run that evaluation over a list of field codes.
Imports Aldenor.Types


Imports Aldenor.Office
Imports Aldenor.Data

Namespace Aldenor.Data

	Public Class SwReportDataSourceList
		Inherits List(Of SwReportDataSource)

		''' <summary>
		''' Name/value pairs that NR_GetDataFieldValue checks after the current row and before
		''' NR_ExtraValuesCollection; as created here the dictionary uses the default comparer, so
		''' keys match case-sensitively.
		''' </summary>
		Private _NR_ExtraValuesDictionary As New Dictionary(Of String, String)
		Property NR_ExtraValuesDictionary As Dictionary(Of String, String)
			Get
				Return _NR_ExtraValuesDictionary
			End Get
			Set
				_NR_ExtraValuesDictionary = Value
			End Set
		End Property

		''' <summary>
		''' Second extra-value store, checked only when NR_ExtraValuesDictionary has no entry for
		''' the field code; setting either store to Nothing makes the lookup skip it.
		''' </summary>
		Private _NR_ExtraValuesCollection As New SwParameterCollection
		Property NR_ExtraValuesCollection As SwParameterCollection
			Get
				Return _NR_ExtraValuesCollection
			End Get
			Set
				_NR_ExtraValuesCollection = Value
			End Set
		End Property

		''' <summary>
		''' Fallback that FindByDataSourceName uses when no stored source matches; a returned view
		''' is wrapped and added to the list.
		''' </summary>
		Private _GetDataSourceCallback As GetDataSourceCallbackDelegate = Nothing
		Property GetDataSourceCallback As GetDataSourceCallbackDelegate
			Get
				Return _GetDataSourceCallback
			End Get
			Set
				_GetDataSourceCallback = Value
			End Set
		End Property
		''' <summary>
		''' A Nothing result with a non-empty strError makes FindByDataSourceName return Nothing,
		''' with the error prefixed by the requested name.
		''' </summary>
		Delegate Function GetDataSourceCallbackDelegate(ByVal strDataSourceName As String, ByRef strError As String) As DataView

		''' <summary>
		''' Last resort of NR_GetDataFieldValue; its error text is dropped, and a Nothing result
		''' gives an empty value.
		''' </summary>
		Private _GetDataValueCallback As GetDataValueCallbackDelegate = Nothing
		Property GetDataValueCallback As GetDataValueCallbackDelegate
			Get
				Return _GetDataValueCallback
			End Get
			Set
				_GetDataValueCallback = Value
			End Set
		End Property
		Delegate Function GetDataValueCallbackDelegate(ByVal strFieldCode As String, ByRef strError As String) As SwVariant

		''' <summary>
		''' Registers a table that is already built. The replacement lookup ignores case, so adding
		''' "Orders" removes an existing "orders". It is FindByDataSourceName with default
		''' arguments, so an entry flagged OnlyShowInViewer is not found and stays.
		''' GetDataSourceCallback may also be invoked, and any source it adds is then removed here.
		''' </summary>
		Public Function AddDataTable(ByVal strDataSourceName As String, ByVal dt As DataTable, Optional ByVal intDataSourceFlags As SwReportDataSourceFlags = SwReportDataSourceFlags.None, Optional ByVal strIndexField As String = "", Optional ByVal strIndexField2 As String = "") As SwReportDataSource
			Dim rcDataSource As New SwReportDataSource
			rcDataSource.DataSourceName = strDataSourceName
			rcDataSource.DataSourceType = SwReportDataSourceType.DataTable
			rcDataSource.DataTable = dt
			rcDataSource.IndexField = strIndexField
			rcDataSource.IndexField2 = strIndexField2
			rcDataSource.Flags = intDataSourceFlags

			'	If there is already a datasource with this name, then remove it
			Dim rcRemove As SwReportDataSource = FindByDataSourceName(strDataSourceName)
			If rcRemove IsNot Nothing Then
				Remove(rcRemove)
			End If

			'	Add
			Add(rcDataSource)

			Return rcDataSource
		End Function

		''' <summary>
		''' Same replace-then-add rule as AddDataTable, for a DataView; flags and index fields keep
		''' their defaults.
		''' </summary>
		Public Function AddDataView(ByVal strName As String, ByVal dv As DataView) As SwReportDataSource
			Dim rcDataSource As New SwReportDataSource
			rcDataSource.DataSourceName = strName
			rcDataSource.DataSourceType = SwReportDataSourceType.DataView
			rcDataSource.DataView = dv

			'	If there is already a datasource with this name, then remove it
			Dim rcRemove As SwReportDataSource = FindByDataSourceName(strName)
			If rcRemove IsNot Nothing Then
				Remove(rcRemove)
			End If

			'	Add
			Add(rcDataSource)

			Return rcDataSource
		End Function

		''' <summary>
		''' Registers a table that has not been built yet: the callback and its params are stored so
		''' that LoadDataTableOnDemandIfNeeeded can produce the table later, for example when
		''' FindByDataSourceName is called with boolEnsureLoaded.
		''' </summary>
		Public Function AddLoadOnDemandDataTable(ByVal strDataSourceName As String, ByVal callback As SwReportDataSource.LoadOnDemandDataTableDelegate, Optional ByVal params() As Object = Nothing, Optional ByVal intDataSourceFlag As SwReportDataSourceFlags = SwReportDataSourceFlags.None, Optional ByVal strIndexField As String = "", Optional ByVal strIndexField2 As String = "") As SwReportDataSource
			Dim rcDataSource As New SwReportDataSource
			rcDataSource.DataSourceName = strDataSourceName
			rcDataSource.DataSourceType = SwReportDataSourceType.DataTable
			rcDataSource.DataTableCallback = callback
			rcDataSource.DataTableCallbackParameters = params
			rcDataSource.Flags = intDataSourceFlag
			rcDataSource.IndexField = strIndexField
			rcDataSource.IndexField2 = strIndexField2

			'	If there is already a datasource with this name, then remove it
			Dim rcRemove As SwReportDataSource = FindByDataSourceName(strDataSourceName)
			If rcRemove IsNot Nothing Then
				Remove(rcRemove)
			End If

			'	Add
			Add(rcDataSource)

			Return rcDataSource
		End Function


		''' <summary>
		''' Both sides are lowered with ToLower, so names compare without regard to case. The first
		''' pass skips sources flagged OnlyShowInViewer, but the underscore pass does not check that
		''' flag. With boolEnsureLoaded, a load failure is written to strError while the source is
		''' still returned, so callers must test strError as well as the result.
		''' </summary>
		Public Function FindByDataSourceName(ByVal strName As String, Optional ByVal boolEnsureLoaded As Boolean = False, Optional ByVal boolCheckForUnderscoredName As Boolean = False, Optional ByRef strError As String = "", Optional dseReport As Office.DseReports.SwDseReport = Nothing, Optional dseSection As Office.DseReports.DseSection = Nothing) As SwReportDataSource

			' An empty name returns Nothing before either pass or the callback runs.
			If strName = String.Empty Then
				Return Nothing
			End If

			For Each rcDataSource As SwReportDataSource In Me
				If rcDataSource.DataSourceName.ToLower = strName.ToLower Then
					If (rcDataSource.Flags And SwReportDataSourceFlags.OnlyShowInViewer) = 0 Then
						If boolEnsureLoaded Then
							' Set before loading so the load can see the report and section.
							rcDataSource.TempDseReport = dseReport
							rcDataSource.TempDseSection = dseSection
							strError = rcDataSource.LoadDataTableOnDemandIfNeeeded
							If strError <> String.Empty Then
								strError = "Unable to load DataSource '" & rcDataSource.DataSourceName & "': " & strError
							End If
						End If
						Return rcDataSource
					End If
				End If
			Next

			'Second try with underscored name check (deprecated -> in new report designer check if data source exists (otherwise error) )
			If boolCheckForUnderscoredName Then
				For Each rcDataSource As SwReportDataSource In Me
					' For example, a request for "Globals" matches a source named "_globals".
					If rcDataSource.DataSourceName.ToLower = "_" & strName.ToLower Then
						If boolEnsureLoaded Then
							rcDataSource.TempDseReport = dseReport
							rcDataSource.TempDseSection = dseSection
							strError = rcDataSource.LoadDataTableOnDemandIfNeeeded
							If strError <> String.Empty Then
								strError = "Unable to load DataSource '" & rcDataSource.DataSourceName & "': " & strError
							End If
						End If
						Return rcDataSource
					End If
				Next
			End If

			'Try to get data source via callback
			If GetDataSourceCallback IsNot Nothing Then
				' Reached only when both passes miss; strError is passed through so the callback
				' can report why it has no view.
				Dim dv As DataView = GetDataSourceCallback(strName, strError)
				If dv IsNot Nothing Then
					Dim dataSource As New SwReportDataSource
					dataSource.DataView = dv
					dataSource.DataSourceName = strName
					dataSource.DataSourceType = SwReportDataSourceType.DataView

					' Adding the wrapped view caches it: the next lookup of the same name is met
					' by the first pass without calling the callback again.
					Add(dataSource)

					Return dataSource
				Else
					' A Nothing view with an empty error falls through to the final Return
					' Nothing.
					If strError <> String.Empty Then
						strError = String.Format("Error getting DataSource '{0}' by callback: {1}", strName, strError)
						Return Nothing
					End If
				End If
			End If

			Return Nothing
		End Function

		''' <summary>
		''' Handed to the expression evaluator to turn a lookup-table name into a table. It resolves
		''' through FindByDataSourceName with the underscore fallback but without forcing a load.
		''' The source's two index field names travel with the table as custom properties.
		''' </summary>
		Private Function SwExpressionFetchLookupTableCallback(ByVal strTableName As String) As SwLookupTable
			'	Get data source by name
			Dim rcDataSource As SwReportDataSource = FindByDataSourceName(strTableName, False, True)
			If rcDataSource Is Nothing Then
				Return Nothing
			End If

			'	Get data table from data source
			Dim dt As DataTable = rcDataSource.GetDataTable
			If dt Is Nothing Then
				Return Nothing
			End If

			Dim mylookutable As New SwLookupTable(dt, True)
			mylookutable.CustomProperties.Add("IndexField", rcDataSource.IndexField)
			mylookutable.CustomProperties.Add("IndexField2", rcDataSource.IndexField2)

			'	Return table
			Return mylookutable
		End Function


		''' <summary>
		''' A leading "=" is stripped, so "=A+B" and "A+B" share one cache entry. Each identifier is
		''' resolved through NR_GetDataFieldValue against dsCurrentDataSource, and then each entry
		''' of dictExtraValues is added as a string value. An evaluation error is copied to strError
		''' and replaced by an empty value.
		''' </summary>
		Public Function NR_EvaluateComplexFieldCode(ByVal strExpression As String, ByVal boolIteratingRows As Boolean, ByVal dsCurrentDataSource As SwReportDataSource, ByRef strError As String, Optional dictExtraValues As Dictionary(Of String, String) = Nothing) As SwVariant
			' A Static local in an instance method is kept per instance, so parsed expressions are
			' reused across all calls on the same list.
			Static dictCache As New Dictionary(Of String, ExpressionCacheItem)

			'	Remove a leading = sign
			strExpression = Aldenor.Types.SwString.StrEnsureNoPrefix(strExpression, "=")

			Dim cacheexpress As ExpressionCacheItem = Nothing
			dictCache.TryGetValue(strExpression, cacheexpress)

			If cacheexpress Is Nothing Then
				cacheexpress = New ExpressionCacheItem
				cacheexpress.IdentifierNames = Expressions.SwExpression.GetIdentifierNames(strExpression, strError)
				' When the identifier scan fails, the method returns before caching, so the same
				' expression is scanned again on the next call.
				If strError <> String.Empty Then
					Return New SwVariant("")
				End If

				cacheexpress.Expression = Expressions.SwExpression.Parse(strExpression, strError)
				dictCache.Add(strExpression, cacheexpress)
			End If


			Dim parameters As New Expressions.SwExpressionEvaluateParameters
			' Lets lookup functions inside the expression reach this list's data sources as
			' tables.
			parameters.FetchLookupTableCallback = AddressOf SwExpressionFetchLookupTableCallback


			'	Go through all identifier names
			'(overwrites row fields and function names -> can't use names for both)
			For Each strIdentifierName As String In cacheexpress.IdentifierNames

				Dim valueFieldValue As SwVariant = NR_GetDataFieldValue(strIdentifierName, dsCurrentDataSource)
				If valueFieldValue Is Nothing Then
					Continue For
				End If

				parameters.SymbolTableVariantCollection.Add(valueFieldValue, strIdentifierName)

			Next

			' Extra values are added after the identifiers, on top of the values the identifier
			' lookup already supplied.
			If dictExtraValues IsNot Nothing Then
				For Each key As String In dictExtraValues.Keys
					parameters.SymbolTableVariantCollection.Add(New SwVariant(dictExtraValues.Item(key)), key)
				Next
			End If

			Dim valoriginal As SwVariant = cacheexpress.Expression.Evaluate(parameters)

			' Callers therefore get a string result on failure and must check strError to detect
			' it.
			If valoriginal.VariantType = SwVariantType.Error Then
				strError = valoriginal.ValString
				valoriginal = New SwVariant(String.Empty)
			End If

			Return valoriginal
		End Function

		''' <summary>
		''' Holds one parsed expression with its identifier list, so neither is recomputed for a
		''' repeated expression string.
		''' </summary>
		Private Class ExpressionCacheItem
			Public IdentifierNames As List(Of String)
			Public Expression As Expressions.SwExpressionNode
		End Class


		''' <summary>
		''' The first hit wins, in this order: the current row, NR_ExtraValuesDictionary,
		''' NR_ExtraValuesCollection, the first row of Header and then Globals,
		''' GetDataValueCallback, and finally an empty string.
		''' </summary>
		Private Function NR_GetDataFieldValue(ByVal strFieldCode As String, ByVal dsCurrentDataSource As SwReportDataSource) As SwVariant

			Dim strValue As String = String.Empty

			'	If iterating rows, get field from current row
			If dsCurrentDataSource IsNot Nothing Then

				' Past the last row, the marker text "<?EOF?>" is returned instead of falling
				' through to the other stores.
				If dsCurrentDataSource.EOF Then
					Return New SwVariant("<?EOF?>")
				End If

				Dim rcCurrentRow As DataRow = dsCurrentDataSource.GetCurrentDataRow
				If rcCurrentRow Is Nothing Then
					Return New SwVariant("<?EOF?>")
				End If

				'	Get field value
				Dim varValue As Object = SwDataRow.GetValue(rcCurrentRow, strFieldCode, Nothing, Nothing, False)
				' A Nothing from the row lookup falls through to the extra-value stores below.
				If varValue IsNot Nothing Then
					Return New SwVariant(varValue)
				End If

			End If

			'	If not on field, then get value from NR_ExtraValues collection
			If (NR_ExtraValuesDictionary IsNot Nothing) Then
				If NR_ExtraValuesDictionary.ContainsKey(strFieldCode) Then
					strValue = NR_ExtraValuesDictionary.Item(strFieldCode)
					Return New SwVariant(strValue)
				End If
			End If

			If (NR_ExtraValuesCollection IsNot Nothing) Then
				If NR_ExtraValuesCollection.ParameterExists(strFieldCode) Then
					strValue = NR_ExtraValuesCollection.GetParameterString(strFieldCode, "")
					Return New SwVariant(strValue)
				End If
			End If
			'	If still not, then look in otherwise reserved datasources
			Dim arrayShortcutsReservedDataSources(1) As String
			arrayShortcutsReservedDataSources(0) = "Header"
			arrayShortcutsReservedDataSources(1) = "Globals"

			For Each strDataSourceName As String In arrayShortcutsReservedDataSources
				' Forces a load and also accepts "_Header" or "_Globals". Only row 0 is read, and
				' a column check guards the read, so a field missing from Header moves on to
				' Globals.
				Dim dataSourceShortcut As SwReportDataSource = FindByDataSourceName(strDataSourceName, True, True)
				If dataSourceShortcut IsNot Nothing Then
					If dataSourceShortcut.DataTable IsNot Nothing Then
						If dataSourceShortcut.DataTable.Rows.Count > 0 Then
							'	Get field value
							If SwDataTable.HasColumn(dataSourceShortcut.DataTable, strFieldCode) Then
								Dim varValue As Object = SwDataRow.GetValue(dataSourceShortcut.DataTable.Rows(0), strFieldCode, Nothing, Nothing, False)
								Return New SwVariant(varValue)
							End If
						End If
					End If
				End If
			Next

			'Last try fetch value via callback
			If GetDataValueCallback IsNot Nothing Then
				Dim strCallbackError As String = String.Empty
				' The callback's error text is kept local and dropped.
				Dim varValue As SwVariant = GetDataValueCallback(strFieldCode, strCallbackError)
				If varValue IsNot Nothing Then
					Return varValue
				End If
			End If

			' An unresolved name evaluates to an empty string, not an error.
			Return New SwVariant("")

		End Function

		''' <summary>
		''' Evaluates each distinct field code with no current row, so values can come only from the
		''' extra-value stores, the Header and Globals sources and GetDataValueCallback. A duplicate
		''' code is evaluated once. The literal String.Empty passed for strError means any error
		''' text is discarded.
		''' </summary>
		Public Function NR_GetFieldCodeValueCollection(ByVal listFieldCodes As List(Of String)) As SwParameterCollection

			Dim collValues As New SwParameterCollection
			For Each strFieldCode As String In listFieldCodes

				If collValues.ParameterExists(strFieldCode) Then
					'Only add once
					Continue For
				End If

				Dim strValue As String = String.Empty

				Dim valValue As SwVariant = Me.NR_EvaluateComplexFieldCode(strFieldCode, False, Nothing, String.Empty)
				If valValue.VariantType = SwVariantType.Error Then
					collValues.Add(strFieldCode, String.Empty)
				Else
					collValues.Add(strFieldCode, valValue.ToString)
				End If

			Next

			Return collValues

		End Function
		''' <summary>
		''' Uses the same evaluation and duplicate rule as NR_GetFieldCodeValueCollection, but
		''' returns a dictionary keyed by the field code text.
		''' </summary>
		Public Function NR_GetFieldCodeValueDictionary(ByVal listFieldCodes As List(Of String)) As Dictionary(Of String, String)
			Dim dict As New Dictionary(Of String, String)
			For Each strFieldCode As String In listFieldCodes

				If dict.ContainsKey(strFieldCode) Then
					'Only add once
					Continue For
				End If

				Dim strValue As String = String.Empty

				Dim valvalue As SwVariant = Me.NR_EvaluateComplexFieldCode(strFieldCode, False, Nothing, String.Empty)

				If valvalue.VariantType = SwVariantType.Error Then
					dict.Add(strFieldCode, String.Empty)
				Else
					dict.Add(strFieldCode, valvalue.ToString)
				End If

			Next
			Return dict
		End Function

		''' <summary>
		''' Reads the Developer/UseNrReportValues switch from a fixed ini file path, passing False
		''' to ReadBoolean as the fallback.
		''' </summary>
		Public Shared Function NR_UseNewReportExpressions() As Boolean
			'return true if ini file in properties in the app exists with switch is on

			Dim iniFile As New Aldenor.IO.SwIniFile("C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Config\Aldenor Studio.ini")
			Return iniFile.ReadBoolean("Developer", "UseNrReportValues", False)

		End Function

		''' <summary>
		''' Copies name/value pairs in collection order; Dictionary.Add throws ArgumentException if
		''' two parameters share a name.
		''' </summary>
		Public Shared Function NR_ConvertParamsCollectionToDictionary(ByVal collParams As SwParameterCollection) As Dictionary(Of String, String)
			Dim dictValues As New Dictionary(Of String, String)
			For Each prm As SwParameter In collParams
				dictValues.Add(prm.ParameterName, prm.ParameterValue)
			Next

			Return dictValues
		End Function

	End Class

End Namespace
