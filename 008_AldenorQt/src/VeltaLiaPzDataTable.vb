' Base node for parts-database tables: it names the table, fills in each property's variant type
' once per table class, and computes derived columns of a DataRow from other columns.
' PzInitializeAllDataTableClasses has to run before CalculateValues, because CalculateFilterValue
' switches on each contained property's variant type and writes "#" for Unknown. CalculateValues
' sends each property definition, by the bit flags in its CalcFunction, to one of four private
' calculators. Each calculator reads the row and writes its result into the column named after the
' property, and errors come back as text.
Option Strict On
Imports System.Data
Partial Public Class VeltaLiaPzDataTable
    Inherits Aldenor.Qt.Node.Base.VeltaLiaNode

    Public Overrides Sub InitializePropertyDefinitions( ByVal listDefinitions As Aldenor.Qt.Node.Base.VeltaLiaNodePropertyDefinitionList )
        MyBase.InitializePropertyDefinitions( listDefinitions )
    End Sub
    Public Overridable ReadOnly Property PzTableDisplayName( ) As String
        Get
            Return "Base Table"
        End Get
    End Property
    ''' <summary>
    ''' CalculatePropertyValueCodeList uses this as the class name for property-value lookups.
    ''' Subclasses can override it.
    ''' </summary>
    Public Overridable ReadOnly Property PzTableQlibClassName( ) As String
        Get
            Return "Database."
        End Get
    End Property
    Public Overridable ReadOnly Property PzDatabaseTableName( ) As String
        Get
            Return "Pz_"
        End Get
    End Property
    ''' <summary>
    ''' Each listed table class gets one temporary instance, made only so its property definitions
    ''' get variant types.
    ''' </summary>
    Public Shared Sub PzInitializeAllDataTableClasses( )
        PzInitializeClass( Of VeltaLiaPzDtPartsValveBodies )( )
        PzInitializeClass( Of VeltaLiaPzDtPartsActuators )( )
        PzInitializeClass( Of VeltaLiaPzDtPartsValveAssemblies )( )
    End Sub
    ''' <summary>
    ''' The New constraint lets Activator build the instance. The instance itself is dropped after
    ''' setting variant types.
    ''' </summary>
    Private Shared Sub PzInitializeClass( Of T As {New, VeltaLiaPzDataTable} )( )
        Dim oTable As T = Activator.CreateInstance( Of T )( )
        oTable.PzSetVariantTypesInClass( )
    End Sub
    ''' <summary>
    ''' Fills in only definitions whose variant type is still Unknown, taking the type from the
    ''' matching live property. Definitions without a property of that name stay Unknown.
    ''' </summary>
    Private Sub PzSetVariantTypesInClass( )
        For Each oDefinition As Aldenor.Qt.Node.Base.VeltaLiaNodePropertyDefinition In Me.NodePropertyDefinitions
            If oDefinition.PzInfo.VariantType <> Global.Aldenor.Types.SwVariantType.Unknown Then
                ' Already set
                Continue For
            End If
            Dim oFoundProperty As Node.Base.VeltaLiaNodeProperty = Me.NodeProperties.FindPropertyByName( oDefinition.PropertyName )
            If oFoundProperty Is Nothing Then
                ' Toolbox property is not defined
                Continue For
            End If
            oDefinition.PzInfo.VariantType = oFoundProperty.GetVariantType( )
        Next oDefinition
    End Sub
    Public Overridable Function PzCreateDataTable( ) As DataTable
        Return Me.NodeProperties.CreateDataTable( True )
    End Function
    ''' <summary>
    ''' The flag tests are independent. If a definition has several bits set, each matching
    ''' calculator writes the same column in this order, and the last one wins.
    ''' </summary>
    Public Overridable Function CalculateValues( ByVal dr As DataRow ) As String
        For Each oProperty As Node.Base.VeltaLiaNodePropertyDefinition In Me.NodePropertyDefinitions
            If ( CInt( oProperty.PzInfo.CalcFunction ) And CInt( Node.Base.VeltaLiaNodePropertyPzCalcFunction.FlagsString ) ) > 0 Then
                dr( oProperty.PropertyName ) = CalculateFlagsValue( dr, oProperty )
            End If
            If ( CInt( oProperty.PzInfo.CalcFunction ) And CInt( Node.Base.VeltaLiaNodePropertyPzCalcFunction.FlagsDisplayText ) ) > 0 Then
                dr( oProperty.PropertyName ) = CalculateFlagsDisplayText( dr, oProperty )
            End If
            If ( CInt( oProperty.PzInfo.CalcFunction ) And CInt( Node.Base.VeltaLiaNodePropertyPzCalcFunction.FilterString ) ) > 0 Then
                dr( oProperty.PropertyName ) = CalculateFilterValue( dr, oProperty )
            End If
            If ( CInt( oProperty.PzInfo.CalcFunction ) And CInt( Node.Base.VeltaLiaNodePropertyPzCalcFunction.PropertyValueCodeList ) ) > 0 Then
                Dim strError As String = String.Empty
                ' The column is assigned before strError is checked, so on a failed lookup it ends
                ' up empty and the remaining properties are left uncalculated.
                dr( oProperty.PropertyName ) = CalculatePropertyValueCodeList( dr, oProperty, ",", "|", strError )
                If strError <> String.Empty Then
                    Return "Property '" & oProperty.PropertyName & "': " & strError
                End If
            End If
        Next oProperty
        Return String.Empty
    End Function
    ''' <summary>
    ''' Returns 0 when there are no contained properties. SetBit gets position 1 for the first
    ''' contained property, 2 for the second, and so on, each set from that property's Boolean
    ''' column.
    ''' </summary>
    Private Function CalculateFlagsValue( ByVal dr As DataRow, ByVal qlProperty As Node.Base.VeltaLiaNodePropertyDefinition ) As Integer
        If qlProperty.PzInfo.ContainedProperties Is Nothing Then
            Return 0
        End If
        Dim intFlagPropertyIndex As Integer = 0
        Dim intValue As Integer = 0
        For Each oContainedProperty As Node.Base.VeltaLiaNodePropertyDefinition In qlProperty.PzInfo.ContainedProperties
            intFlagPropertyIndex += 1
            Dim bFlagValue As Boolean = Aldenor.Data.SwDataRow.GetBooleanValue( dr, oContainedProperty.PropertyName )
            intValue = Global.Aldenor.Types.SwInteger.SetBit( intValue, intFlagPropertyIndex, bFlagValue )
        Next
        Return intValue
    End Function
    ''' <summary>
    ''' Reads its flag list from the reference property, not from qlProperty itself. For flags A, B
    ''' and C where only A and C are true, the result is "A; C" using their labels.
    ''' </summary>
    Private Function CalculateFlagsDisplayText( ByVal dr As DataRow, ByVal qlProperty As Node.Base.VeltaLiaNodePropertyDefinition, Optional ByVal strDelimiter As String = "; " ) As String
        Dim qlReference As Node.Base.VeltaLiaNodePropertyDefinition = qlProperty.PzInfo.ReferenceProperty
        If qlReference Is Nothing Then
            Return String.Empty
        End If
        If qlReference Is Nothing Then
            Return String.Empty
        End If
        If qlReference.PzInfo.ContainedProperties Is Nothing Then
            Return String.Empty
        End If
        Dim strDisplayText As String = String.Empty
        For Each oContainedProperty As Node.Base.VeltaLiaNodePropertyDefinition In qlReference.PzInfo.ContainedProperties
            Dim bFlagValue As Boolean = Aldenor.Data.SwDataRow.GetBooleanValue( dr, oContainedProperty.PropertyName )
            If bFlagValue = True Then
                If strDisplayText <> String.Empty Then
                    strDisplayText &= strDelimiter
                End If
                strDisplayText &= oContainedProperty.PropertyLabel
            End If
        Next
        Return strDisplayText
    End Function
    ''' <summary>
    ''' Appends one piece per contained property, in order: base-36 text for Integer, "1" or "0" for
    ''' Boolean. Two Booleans, true then false, give "10".
    ''' </summary>
    Private Function CalculateFilterValue( ByVal dr As DataRow, ByVal qlProperty As Node.Base.VeltaLiaNodePropertyDefinition ) As String
        If qlProperty.PzInfo.ContainedProperties Is Nothing Then
            Return String.Empty
        End If
        Dim strValue As String = String.Empty
        Dim intFlagPropertyIndex As Integer = 0
        For Each oContainedProperty As Node.Base.VeltaLiaNodePropertyDefinition In qlProperty.PzInfo.ContainedProperties
            Select Case oContainedProperty.PzInfo.VariantType
                Case Global.Aldenor.Types.SwVariantType.Integer
                    Dim intValue As Integer = Aldenor.Data.SwDataRow.GetIntegerValue( dr, oContainedProperty.PropertyName, 0, 0 )
                    strValue &= Global.Aldenor.Types.SwString.StrHex36( intValue )
                Case Global.Aldenor.Types.SwVariantType.Boolean
                    Dim bValue As Boolean = Aldenor.Data.SwDataRow.GetBooleanValue( dr, oContainedProperty.PropertyName )
                    strValue &= Global.Aldenor.Types.SwString.IIf( bValue = True, "1", "0" )
                Case Else
                    strValue &= "#"
                    If System.Diagnostics.Debugger.IsAttached Then Stop
            End Select
        Next
        Return strValue
    End Function

    ''' <summary>
    ''' Turns the reference column's delimited text into a delimited list of numeric codes. For
    ''' "Red, Blue" where Red maps to 3 and Blue to 7, the result is "|3|7|".
    ''' </summary>
    Private Function CalculatePropertyValueCodeList( ByVal dr As DataRow, ByVal qlProperty As Node.Base.VeltaLiaNodePropertyDefinition, ByVal strDelimInput As String, ByVal strDelimOutput As String, ByRef strError As String ) As String
        Dim qlReference As Node.Base.VeltaLiaNodePropertyDefinition = qlProperty.PzInfo.ReferenceProperty
        If qlReference Is Nothing Then
            Return String.Empty
        End If

        Dim strListFrom As String = Aldenor.Data.SwDataRow.GetStringValue( dr, qlReference.PropertyName, "", "" )
        ' RemoveEmptyEntries drops empty pieces between delimiters, as in "Red,,Blue". An entry of
        ' only spaces still becomes an empty string after Trim and is looked up.
        Dim astrListFrom As String( ) = strListFrom.Split( New String( ) {strDelimInput}, StringSplitOptions.RemoveEmptyEntries )

        Dim qlLookupProperty As Node.Base.VeltaLiaNodePropertyDefinition = qlReference
        Dim strClassName As String = Me.PzTableQlibClassName
        ' When a separate lookup property is given, its class's name replaces this table's. This
        ' assumes ReferenceClassForPropertyValues is set along with it.
        If Not qlProperty.PzInfo.ReferencePropertyForPropertyValues Is Nothing Then
            qlLookupProperty = qlProperty.PzInfo.ReferencePropertyForPropertyValues
            strClassName = qlProperty.PzInfo.ReferenceClassForPropertyValues.PzTableQlibClassName
        End If

        Dim strListTo As String = String.Empty
        For Each strItemFrom As String In astrListFrom
            strItemFrom = strItemFrom.Trim
            Dim intPropertyValue As Integer = Pz.VeltaLiaPzDataTables.Pz_Schema_PropertyValues.FindPropertyValue( strClassName, qlLookupProperty.PropertyName, strItemFrom, -1 )
            ' -1 is the lookup's not-found default. One unmapped entry fails the whole list.
            If intPropertyValue = -1 Then
                strError = "Unable to map text value '" & strItemFrom & "'"
                Return String.Empty
            End If
            If strListTo.Length > 0 Then
                strListTo &= strDelimOutput
            End If
            strListTo &= intPropertyValue.ToString
        Next
        ' The list is wrapped in delimiters, so an empty source gives "||". Wrapping every code
        ' lets a substring search for "|3|" match exactly.
        strListTo = strDelimOutput & strListTo & strDelimOutput
        Return strListTo
    End Function
End Class
