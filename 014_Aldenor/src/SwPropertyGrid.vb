' Sizes the description pane of a WinForms PropertyGrid and supplies the types that feed it. The
' static routines find the grid's internal child controls by type name and resize them. Number
' converters show a per-class default as a blank cell, and an enum converter shows
' DescriptionAttribute text. PropertyGridObject is the base for objects shown in a grid: its
' GetProperties wraps each reflected property in VeltaLiaDynamicPropertyAttributesDescriptor,
' which asks the object back through IDynamicPropertyAttributes for display name, category,
' description, read-only state and serialization. Values written through a wrapper are clamped by
' range attributes, converted, stored and announced with PropertyChanged. A pending SetError
' message replaces every description until the selection moves from one item to another or
' ClearError runs.
Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports Aldenor.Types
Imports Aldenor.Data

''' <summary> Methods related to <see cref="PropertyGrid"/> usage. </summary>
Public Class SwPropertyGrid

#Region "Methods"

    ''' <summary> Sets the height of the description area of a <see cref="PropertyGrid"/> in pixels. </summary>
    Public Shared Sub SetPropertyGridDescriptionHeight(propertyGrid As PropertyGrid, intHeightPx As Integer)
        Dim ctrlDescription As Control = Nothing
        Dim ctrlPropertyGridView As Control = Nothing

        ' Locates the description and grid-view child controls. Either one stays Nothing when it
        ' is not found, and the private overload then changes nothing.
        GetPropertyGridInternalControls(propertyGrid, ctrlDescription, ctrlPropertyGridView)
        SetPropertyGridDescriptionHeight(propertyGrid, ctrlDescription, ctrlPropertyGridView, intHeightPx)
    End Sub

#End Region

#Region "Extensions - Property Grid"

    ''' <summary> Gets the name of a property as an unchecked string. </summary>
    Public Shared Function GetPropertyName(Of T)(objMemberExpression As System.Linq.Expressions.Expression(Of Func(Of T))) As String
        Dim strUncheckedReturnName As String

        ' Expects a lambda whose body is a plain member access, such as Function() obj.Width,
        ' which yields "Width". Any other body shape makes the CType cast throw
        ' InvalidCastException. The member is not checked to be a property.
        strUncheckedReturnName = CType(objMemberExpression.Body, System.Linq.Expressions.MemberExpression).Member.Name

        Return strUncheckedReturnName
    End Function

    ''' <summary> Sets the height of the description area of a <see cref="PropertyGrid"/> in order to resize it for the text. </summary>
    Public Shared Sub AutoSizeDescriptionToText(propertyGrid As PropertyGrid, strText As String)
        Dim ctrlDescription As Control = Nothing, ctrlPropertyGridView As Control = Nothing

        GetPropertyGridInternalControls(propertyGrid, ctrlDescription, ctrlPropertyGridView)

        ' Without the description control there is nothing to measure against, so the grid is left
        ' untouched.
        If ctrlDescription Is Nothing Then Return

        Dim intLinesNeeded As Integer = 1 'First line is need always
        Dim intMinPixels As Integer = 50 '3 lines of text at least
        ' Starting line height. Below it is raised to the tallest measured line plus one pixel,
        ' and it is never lowered.
        Dim intLineHeightPixels As Integer = 15

        'Approximate: number of lines
        Using g As Graphics = ctrlDescription.CreateGraphics()
            g.PageUnit = GraphicsUnit.Pixel
            ' CrLf is collapsed to Cr first, so each Windows line break splits once instead of
            ' leaving a leading Lf on the next piece. Bare Lf breaks are not split.
            For Each strLine As String In strText.Replace(ControlChars.CrLf, ControlChars.Cr).Split(CChar(ControlChars.Cr))
                Dim intPixelWidthLine As SizeF = g.MeasureString(strLine, ctrlDescription.Font)
                If intLineHeightPixels < CInt(intPixelWidthLine.Height + 1) Then intLineHeightPixels = CInt(intPixelWidthLine.Height + 1)
                ' Wrapped rows beyond the first: the measured width is divided by the width left
                ' after horizontal padding, and CInt rounds the result. Example: a 450 px line in
                ' a 200 px usable width gives 2.25, rounded to 2.
                Dim intLinesNeededForThisLine As Integer = CInt(SwDouble.Divide(intPixelWidthLine.Width, ctrlDescription.Width - ctrlDescription.Padding.Left - ctrlDescription.Padding.Right, 0))
                ' Each source line adds its wrap count plus one for itself, on top of the initial
                ' line. Continuing the example, a single 450 px line gives 1 + 2 + 1 = 4 lines.
                intLinesNeeded = intLinesNeeded + intLinesNeededForThisLine + 1
            Next
            If intLinesNeeded < 1 Then intLinesNeeded = 1
            ' Height is line height times line count, plus vertical padding. With 16 px lines and
            ' 4 lines that is 64 px plus padding.
            intMinPixels = intLineHeightPixels * intLinesNeeded
            intMinPixels = intMinPixels + ctrlDescription.Padding.Top + ctrlDescription.Padding.Bottom
        End Using

        ' The private overload still applies its 50 px floor and its check against the grid view's
        ' top.
        SetPropertyGridDescriptionHeight(propertyGrid, ctrlDescription, ctrlPropertyGridView, intMinPixels)
    End Sub

    ''' <summary> Gets the <see cref="PropertyGrid"/> internal controls of interest. </summary>
    Private Shared Sub GetPropertyGridInternalControls(propertyGrid As PropertyGrid, ByRef ctrlDescription As Control, ByRef ctrlPropertyGridView As Control)
        ' Matches by the runtime type's simple name because these children are framework-internal
        ' types. If several children match, the last one wins. When nothing matches, the ByRef
        ' arguments are left as the caller passed them.
        For Each c As Control In propertyGrid.Controls
            Dim objTypeControl As Type = c.GetType()

            If objTypeControl.Name = "DocComment" Then
                ctrlDescription = c
            ElseIf objTypeControl.Name = "PropertyGridView" Then
                ctrlPropertyGridView = c
            End If
        Next
    End Sub

    ''' <summary> Sets the <see cref="PropertyGrid"/> description text minimum height. </summary>
    Private Shared Sub SetPropertyGridDescriptionHeight(propertyGrid As PropertyGrid, ctrlDescription As Control, ctrlPropertyGridView As Control, intHeightPx As Integer)
        Dim delta As Integer
        Dim intMinHeightPx As Integer = 50

        If ctrlDescription Is Nothing Then Return
        If ctrlPropertyGridView Is Nothing Then Return

        ' Requests below 50 px are raised to 50, so the pane never collapses below that.
        If intMinHeightPx > intHeightPx Then intHeightPx = intMinHeightPx
        delta = intHeightPx - ctrlDescription.Height
        ' delta is how far the description must grow, and it is negative when the pane shrinks.
        ' The change is applied only if the moved top stays below the grid view's top. Example:
        ' description Top 300 and Height 60 with a target of 100 give delta 40. If the view's Top
        ' is 0, the new Top becomes 260; otherwise nothing changes.
        If ctrlDescription.Top - delta > ctrlPropertyGridView.Top Then
            ctrlDescription.Height = intHeightPx
            ' The description grows upward while the grid view shrinks by the same delta, so their
            ' combined height is unchanged.
            ctrlDescription.Top -= delta
            ctrlPropertyGridView.Height -= delta
        End If
    End Sub

#End Region

#Region "Property Dynamic Attributes Extensions"

    ''' <summary> A <see cref="System.ComponentModel.PropertyDescriptor"/> to support dynamically changing <see cref="System.ComponentModel.Attribute"/>s. </summary>
    Public Class VeltaLiaDynamicPropertyAttributesDescriptor
        Inherits PropertyDescriptor

#Region "Properties"
        ''' <summary>
        ''' The reflected descriptor that every value operation is forwarded to. Metadata answers
        ''' come from Component instead.
        ''' </summary>
        Protected Property DefaultPropertyDescriptor As PropertyDescriptor
        ''' <summary>
        ''' The owning object, asked for display name, category, description, read-only state and
        ''' serialization. It is set once in the constructor and can differ from the component
        ''' argument passed to individual calls.
        ''' </summary>
        Protected Property Component As IDynamicPropertyAttributes
#End Region

#Region "Constructor"
        ''' <summary> Initializes a new instance of the <see cref="VeltaLiaDynamicPropertyAttributesDescriptor"/> class. </summary>
        Public Sub New(component As IDynamicPropertyAttributes, propDescriptorDefault As PropertyDescriptor)
            ' The base constructor copies the name and attributes of the reflected descriptor.
            ' That is why Attributes, used below, holds the range and read-only attributes
            ' declared on the property.
            MyBase.New(propDescriptorDefault)
            DefaultPropertyDescriptor = propDescriptorDefault
            Me.Component = component
        End Sub
#End Region

#Region "Methods"
        ' In both cases, I'm just forwarding the request to the default property descriptor.
        Public Overrides Function CanResetValue(component As Object) As Boolean
            Return DefaultPropertyDescriptor.CanResetValue(component)
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return DefaultPropertyDescriptor.ComponentType
            End Get
        End Property

        ''' <summary>
        ''' Reads are neither clamped nor converted; only SetValue adds behaviour on top of the
        ''' reflected descriptor.
        ''' </summary>
        Public Overrides Function GetValue(component As Object) As Object
            Return DefaultPropertyDescriptor.GetValue(component)
        End Function

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return DefaultPropertyDescriptor.PropertyType
            End Get
        End Property

        Public Overrides Sub ResetValue(component As Object)
            DefaultPropertyDescriptor.ResetValue(component)
        End Sub

        ' We will allow the flyweight that we save the property descriptors in to decide whether or not the value should be serialized.
        Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
            ' The owner decides, not the reflected descriptor. The component argument and the
            ' reflected descriptor are passed through to it.
            Return Me.Component.SerializeProperty(component, Me.DefaultPropertyDescriptor)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Dim boolIsReadonly As Boolean = False
                ' A SwReadOnlyInPropertyGrid attribute can only force read-only on. When it is
                ' absent or false, the owner's GetReadOnly decides.
                Dim objAttributeReadonly As SwReadOnlyInPropertyGrid = (From objAttribute In Attributes.OfType(Of SwReadOnlyInPropertyGrid)()).FirstOrDefault()
                If objAttributeReadonly IsNot Nothing Then boolIsReadonly = objAttributeReadonly.IsReadOnly

                ' The reflected descriptor, not this wrapper, is handed to the owner, so the
                ' owner's check reads the declared state and does not re-enter this property.
                Return boolIsReadonly OrElse Component.GetReadOnly(DefaultPropertyDescriptor)
            End Get
        End Property

        ''' <summary>
        ''' Range clamping runs on the raw value before type conversion, so typed strings are
        ''' clamped too. Example: with an integer range of 0 to 100, entering "500" converts to 500
        ''' and is replaced by Max. A value that cannot be converted skips the clamp and reaches the
        ''' converter unchanged.
        ''' </summary>
        Public Overrides Sub SetValue(component As Object, value As Object)
            ' Check first for a SwDoubleRangeAttribute.
            Dim objAttribute1 As SwDoubleRangeAttribute = (From objAttribute In Attributes.OfType(Of SwDoubleRangeAttribute)()).FirstOrDefault()
            If objAttribute1 IsNot Nothing Then
                Try
                    ' CType follows Visual Basic conversion rules, so numeric strings convert here
                    ' as well. Bounds are inclusive: values equal to Min or Max pass unchanged.
                    Dim dblValue As Double = CType(value, Double)

                    If dblValue < objAttribute1.Min Then
                        value = objAttribute1.Min
                    ElseIf dblValue > objAttribute1.Max Then
                        value = objAttribute1.Max
                    End If
                Catch
                    ' ignore
                End Try
            End If

            ' Check for SwIntegerRangeAttribute.
            Dim objAttribute2 As SwIntegerRangeAttribute = (From objAttribute In Attributes.OfType(Of SwIntegerRangeAttribute)()).FirstOrDefault()
            If objAttribute2 IsNot Nothing Then
                Try
                    ' The rounded integer is used only for the comparison. A value within range is
                    ' passed on unrounded: 2.6 compares as 3 but stays 2.6.
                    Dim intAsInteger As Integer = CType(value, Integer)
                    If intAsInteger < objAttribute2.Min Then
                        value = objAttribute2.Min
                    ElseIf intAsInteger > objAttribute2.Max Then
                        value = objAttribute2.Max
                    End If
                Catch
                    ' ignore
                End Try
            End If

            ' By default, we'll use converters to translate the value from (to) a 
            ' string to (from) its original type via its converter.
            If value IsNot Nothing AndAlso DefaultPropertyDescriptor.Converter.CanConvertFrom(value.GetType()) Then value = DefaultPropertyDescriptor.Converter.ConvertFrom(value)

            ' By now value may have passed through the property's converter. With the
            ' blank-default converters below, an empty string arrives here as the default number.
            DefaultPropertyDescriptor.SetValue(component, value)
            ' PropertyChanged is raised on the component that received the value, only after the
            ' store returns. An exception from SetValue skips it.
            Dim objComponentProperties As IDynamicPropertyAttributes = TryCast(component, IDynamicPropertyAttributes)
            If objComponentProperties IsNot Nothing Then
                objComponentProperties.RaisePropertyChangedEvent(DefaultPropertyDescriptor)
            Else
                Debugger.Break()
            End If
        End Sub

        ' The remaining properties all feature the same simple forwarding behavior.
        Public Overrides ReadOnly Property Description() As String
            Get
                ' Goes through the owner, which can substitute an error text and resize the grid's
                ' description pane as a side effect.
                Return Component.GetDescription(DefaultPropertyDescriptor)
            End Get
        End Property

        Public Overrides ReadOnly Property Category() As String
            Get
                Return Component.GetCategory(DefaultPropertyDescriptor)
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayName() As String
            Get
                Return Component.GetDisplayName(DefaultPropertyDescriptor)
            End Get
        End Property
#End Region

    End Class

#End Region

#Region "Property Grid Type Converters"

    ''' <summary> A base implementation for <see cref="TypeConverter"/>'s with defauls for <see cref="Double"/>. </summary>
    Public MustInherit Class DefaultValueTypeConverterDouble
        Inherits TypeConverter
        ''' <summary>
        ''' The number that a blank cell stands for, and that is displayed as a blank cell. Each
        ''' subclass picks one.
        ''' </summary>
        Protected MustOverride Function DefaultValue() As Double

        ''' <summary>
        ''' Only the exact types Double and String are reported as convertible sources.
        ''' </summary>
        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            Return IsSupportedType(sourceType)
        End Function

        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As Global.System.Globalization.CultureInfo, value As Object) As Object
            If value IsNot Nothing Then
                If value.GetType() Is GetType(String) Then
                    Try
                        Dim strValue As String = CType(value, String)
                        ' An empty string maps to the default instead of failing to parse.
                        If strValue = String.Empty Then Return DefaultValue()

                        ' CType parses with Visual Basic conversion rules. The culture argument is
                        ' not consulted.
                        Return CType(strValue, Double)
                    Catch
                        ' Unparseable or out-of-range text also yields the default, so string
                        ' input never raises from here.
                        Return DefaultValue()
                    End Try
                ElseIf value.GetType() Is GetType(Double) Then
                    Return value
                End If
            End If

            ' Nothing and other source types go to the base TypeConverter, which raises
            ' NotSupportedException for them.
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
            Return IsSupportedType(destinationType)
        End Function

        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As Global.System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object
            If value IsNot Nothing Then
                If value.GetType() Is GetType(String) Then
                    If destinationType Is GetType(String) Then
                        Return value
                    Else
                        Try
                            ' Text to Double: a failed parse returns the default. Destinations
                            ' other than Double fall through to the base class below.
                            If destinationType Is GetType(Double) Then Return CType(value, Double)
                        Catch
                            Return DefaultValue()
                        End Try
                    End If
                ElseIf value.GetType() Is GetType(Double) Then
                    If destinationType Is GetType(Double) Then
                        Return value
                    ElseIf destinationType Is GetType(String) Then
                        ' The default is displayed as an empty string, mirroring ConvertFrom. With
                        ' MaxTypeConverterDouble, Double.MaxValue shows blank and a blank entry
                        ' restores Double.MaxValue.
                        If CType(value, Double) = DefaultValue() Then Return String.Empty
                        Return value.ToString()
                    End If
                End If
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        Public Function IsSupportedType(type As Type) As Boolean
            ' Shared by CanConvertFrom and CanConvertTo. It uses exact type identity, so Single or
            ' Nullable(Of Double) are not accepted.
            Return (type Is GetType(Double)) OrElse _
                   (type Is GetType(String))
        End Function

    End Class

    ''' <summary> A <see cref="TypeConverter"/> with 0 as the default for <see cref="Double"/>s. </summary>
    Public Class ZeroDefaultValueTypeConverterDouble
        Inherits DefaultValueTypeConverterDouble

        Protected Overrides Function DefaultValue() As Double
            ' Zero shows as a blank cell, and blank input reads back as zero.
            Return 0
        End Function

    End Class

    ''' <summary> A <see cref="TypeConverter"/> with <see cref="Double.MaxValue"/> as the default for <see cref="Double"/>s. </summary>
    Public Class MaxTypeConverterDouble
        Inherits DefaultValueTypeConverterDouble

        Protected Overrides Function DefaultValue() As Double
            ' Double.MaxValue is the value hidden as blank.
            Return Double.MaxValue
        End Function

    End Class

    ''' <summary> A <see cref="TypeConverter"/> with <see cref="Double.MinValue"/> as the default for <see cref="Double"/>s. </summary>
    Public Class MinTypeConverterDouble
        Inherits DefaultValueTypeConverterDouble

        Protected Overrides Function DefaultValue() As Double
            ' Double.MinValue is the value hidden as blank.
            Return Double.MinValue
        End Function

    End Class

    ''' <summary> A base implementation for <see cref="TypeConverter"/>'s with defauls for <see cref="Integer"/>. </summary>
    Public MustInherit Class DefaultValueTypeConverterInteger
        Inherits TypeConverter
        ''' <summary>
        ''' Same contract as the Double base: this value and an empty string stand for each other.
        ''' </summary>
        Protected MustOverride Function DefaultValue() As Integer

        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            Return IsSupportedType(sourceType)
        End Function

        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As Global.System.Globalization.CultureInfo, value As Object) As Object
            If value IsNot Nothing Then
                If value.GetType() Is GetType(String) Then
                    Try
                        Dim strValue As String = CType(value, String)
                        If strValue = String.Empty Then Return DefaultValue()

                        ' CType to Integer accepts numeric text with a fraction and rounds it with
                        ' banker's rounding, so "2.5" gives 2 and "3.5" gives 4. Text outside the
                        ' Integer range throws and is replaced by the default.
                        Return CType(strValue, Integer)
                    Catch
                        Return DefaultValue()
                    End Try
                ElseIf value.GetType() Is GetType(Integer) Then
                    Return value
                End If
            End If

            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
            Return IsSupportedType(destinationType)
        End Function

        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As Global.System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object
            If value IsNot Nothing Then
                If value.GetType() Is GetType(String) Then
                    If destinationType Is GetType(String) Then
                        Return value
                    Else
                        Try
                            ' A string that cannot become an Integer returns the default.
                            ' Destinations other than Integer go to the base class.
                            If destinationType Is GetType(Integer) Then Return CType(value, Integer)
                        Catch
                            Return DefaultValue()
                        End Try
                    End If
                ElseIf value.GetType() Is GetType(Integer) Then
                    If destinationType Is GetType(Integer) Then
                        Return value
                    ElseIf destinationType Is GetType(String) Then
                        ' Integer.MaxValue and Integer.MinValue are hidden this way by their
                        ' subclasses.
                        If CType(value, Integer) = DefaultValue() Then Return String.Empty
                        Return value.ToString()
                    End If
                End If
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        Public Function IsSupportedType(type As Type) As Boolean
            ' Exact type identity: Long or Short sources and targets are not accepted.
            Return (type Is GetType(Integer)) OrElse _
                   (type Is GetType(String))
        End Function

    End Class

    ''' <summary> A <see cref="TypeConverter"/> with 0 as the default for <see cref="Integer"/>s. </summary>
    Public Class ZeroDefaultValueTypeConverterInteger
        Inherits DefaultValueTypeConverterInteger

        Protected Overrides Function DefaultValue() As Integer
            ' Zero shows as a blank cell, and blank input reads back as zero.
            Return 0
        End Function

    End Class

    ''' <summary> A <see cref="TypeConverter"/> with <see cref="Integer.MaxValue"/> as the default for <see cref="Integer"/>s. </summary>
    Public Class MaxTypeConverterInteger
        Inherits DefaultValueTypeConverterInteger

        Protected Overrides Function DefaultValue() As Integer
            ' Integer.MaxValue is the value hidden as blank.
            Return Integer.MaxValue
        End Function

    End Class

    ''' <summary> A <see cref="TypeConverter"/> with <see cref="Integer.MinValue"/> as the default for <see cref="Integer"/>s. </summary>
    Public Class MinTypeConverterInteger
        Inherits DefaultValueTypeConverterInteger

        Protected Overrides Function DefaultValue() As Integer
            ' Integer.MinValue is the value hidden as blank.
            Return Integer.MinValue
        End Function

    End Class

    ''' <summary> A base implementation for <see cref="TypeConverter"/>'s with defauls for <see cref="Decimal"/>. </summary>
    Public MustInherit Class DefaultValueTypeConverterDecimal
        Inherits TypeConverter
        ''' <summary>
        ''' Same contract as the Double base, for Decimal.
        ''' </summary>
        Protected MustOverride Function DefaultValue() As Decimal

        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            Return IsSupportedType(sourceType)
        End Function

        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As Global.System.Globalization.CultureInfo, value As Object) As Object
            If value IsNot Nothing Then
                If value.GetType() Is GetType(String) Then
                    Try
                        Dim strValue As String = CType(value, String)
                        If strValue = String.Empty Then Return DefaultValue()

                        ' Text that parses but lies outside Decimal's range throws and is replaced
                        ' by the default.
                        Return CType(strValue, Decimal)
                    Catch
                        Return DefaultValue()
                    End Try
                ElseIf value.GetType() Is GetType(Decimal) Then
                    Return value
                End If
            End If

            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
            Return IsSupportedType(destinationType)
        End Function

        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As Global.System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object
            If value IsNot Nothing Then
                If value.GetType() Is GetType(String) Then
                    If destinationType Is GetType(String) Then
                        Return value
                    Else
                        Try
                            If destinationType Is GetType(Decimal) Then Return CType(value, Decimal)
                        Catch
                            Return DefaultValue()
                        End Try
                    End If
                ElseIf value.GetType() Is GetType(Decimal) Then
                    If destinationType Is GetType(Decimal) Then
                        Return value
                    ElseIf destinationType Is GetType(String) Then
                        ' Decimal equality ignores trailing zeros, so 0.00 also displays blank
                        ' under the zero default.
                        If CType(value, Decimal) = DefaultValue() Then Return String.Empty
                        Return value.ToString()
                    End If
                End If
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        Public Function IsSupportedType(type As Type) As Boolean
            Return (type Is GetType(Decimal)) OrElse _
                   (type Is GetType(String))
        End Function

    End Class

    ''' <summary> A <see cref="TypeConverter"/> with 0 as the default for <see cref="Decimal"/>s. </summary>
    Public Class ZeroDefaultValueTypeConverterDecimal
        Inherits DefaultValueTypeConverterDecimal

        Protected Overrides Function DefaultValue() As Decimal
            ' Zero shows as a blank cell, and blank input reads back as zero.
            Return 0
        End Function

    End Class

    ''' <summary> A <see cref="TypeConverter"/> with <see cref="Decimal.MaxValue"/> as the default for <see cref="Decimal"/>s. </summary>
    Public Class MaxTypeConverterDecimal
        Inherits DefaultValueTypeConverterDecimal

        Protected Overrides Function DefaultValue() As Decimal
            ' Decimal.MaxValue is the value hidden as blank.
            Return Decimal.MaxValue
        End Function

    End Class

    ''' <summary> A <see cref="TypeConverter"/> with <see cref="Decimal.MinValue"/> as the default for <see cref="Decimal"/>s. </summary>
    Public Class MinTypeConverterDecimal
        Inherits DefaultValueTypeConverterDecimal

        Protected Overrides Function DefaultValue() As Decimal
            ' Decimal.MinValue is the value hidden as blank.
            Return Decimal.MinValue
        End Function

    End Class

    ''' <summary> A <see cref="TypeConverter"/> to support <see cref="DescriptionAttribute.Description"/>s. </summary>
    Public Class SwEnumDescriptionTypeConverter
        Inherits EnumConverter

#Region "Properties"
        ''' <summary>
        ''' The enum type handled, kept so its fields can be looked up by reflection.
        ''' </summary>
        Private Property Type As Type
#End Region

#Region "Constructor"
        ''' <summary> Initializes a new instance of the <see cref="SwEnumDescriptionTypeConverter"/> class. </summary>
        Public Sub New(objType As Type)
            MyBase.New(objType)
            Type = objType
        End Sub
#End Region

        Public Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean
            ' Only String is reported as a target, which narrows what the base EnumConverter would
            ' allow.
            Return destinationType = GetType(String)
        End Function

        Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As Global.System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object
            ' Enum.GetName returns Nothing for a value that matches no single member, such as a
            ' flag combination, so value must be a defined member. The destinationType argument is
            ' not checked.
            Dim fi As Reflection.FieldInfo = Type.GetField([Enum].GetName(Type, value))
            Dim dna As Global.System.ComponentModel.DescriptionAttribute = DirectCast(Attribute.GetCustomAttribute(fi, GetType(Global.System.ComponentModel.DescriptionAttribute)), Global.System.ComponentModel.DescriptionAttribute)

            ' Members without a DescriptionAttribute display their name.
            If dna IsNot Nothing Then Return dna.Description
            Return value.ToString
        End Function

        Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
            Return sourceType = GetType(String)
        End Function

        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As Global.System.Globalization.CultureInfo, value As Object) As Object
            ' Scans every field of the enum, and an exact, case-sensitive description match wins.
            ' Example: a member declared with Description "High speed" is returned for "High
            ' speed", while its bare name is handled by the fallback below.
            For Each fld As Reflection.FieldInfo In Type.GetFields()
                Dim dna As Global.System.ComponentModel.DescriptionAttribute = DirectCast(Attribute.GetCustomAttribute(fld, GetType(Global.System.ComponentModel.DescriptionAttribute)), Global.System.ComponentModel.DescriptionAttribute)
                If (dna IsNot Nothing) AndAlso (CType(value, String) = dna.Description) Then Return [Enum].Parse(Type, fld.Name)
            Next

            Try
                ' The fallback accepts member names and numeric text; anything else is caught.
                Return [Enum].Parse(Type, CType(value, String))
            Catch
                ' On failure the result is a boxed Integer zero, not a value of the enum type.
                Return 0
            End Try
        End Function

    End Class

#End Region

#Region "Property Grid Object - Base object"

    ''' <summary> Base class for <see cref="PropertyGrid"/> populated objects. </summary>
    Public MustInherit Class PropertyGridObject
        Implements IDynamicPropertyAttributes
        Implements INotifyPropertyChanged
        Implements ICustomTypeDescriptor

#Region "Properties"

        ''' <summary>
        ''' WithEvents rewires the Disposed and Resize handlers below whenever the field is
        ''' reassigned. SelectedGridItemChanged is wired by hand in the setter.
        ''' </summary>
        Private WithEvents mvarPropertyGrid As PropertyGrid = Nothing
        ''' <summary> The <see cref="PropertyGrid"/> to update selected item properties description on. </summary>
        <Browsable(False), SwInXml(False), SwClone(False)>
        Public Property PropertyGrid() As PropertyGrid
            Set(ByVal value As PropertyGrid)
                ' Unhooking the old grid before hooking the new one keeps a single subscription.
                ' Assigning the same grid again changes nothing.
                If value IsNot mvarPropertyGrid Then
                    If mvarPropertyGrid IsNot Nothing Then RemoveHandler mvarPropertyGrid.SelectedGridItemChanged, AddressOf PropertyGrid_SelecteGridItemChanged
                    mvarPropertyGrid = value
                    If mvarPropertyGrid IsNot Nothing Then AddHandler mvarPropertyGrid.SelectedGridItemChanged, AddressOf PropertyGrid_SelecteGridItemChanged
                End If
            End Set
            Get
                Return mvarPropertyGrid
            End Get
        End Property

        ''' <summary> The current error set by <see cref="SetError"/>. </summary>
        <Browsable(False), SwInXml(False)>
        Private Property PropertyGridError As String = String.Empty

        ''' <summary> Keeps track of the last description shown, to resize the description area for it. </summary>
        <Browsable(False), SwInXml(False)>
        Private Property LastDescription As String = String.Empty
#End Region

#Region "Event Handlers"
        Private Sub PropertyGrid_Disposed(sender As System.Object, e As System.EventArgs) Handles mvarPropertyGrid.Disposed
            ' Clearing the property drops the disposed grid, which also unhooks all three
            ' handlers.
            PropertyGrid = Nothing
        End Sub

        Private Sub PropertyGrid_Resize(sender As System.Object, e As System.EventArgs) Handles mvarPropertyGrid.Resize
            ' Re-fits the pane to the last text shown, because the wrap count depends on the
            ' grid's width.
            If PropertyGrid IsNot Nothing Then SwPropertyGrid.AutoSizeDescriptionToText(PropertyGrid, LastDescription)
        End Sub

        Private Sub PropertyGrid_SelecteGridItemChanged(sender As Object, e As SelectedGridItemChangedEventArgs)
            ' Only a move from one item to a different one clears the error. The first selection,
            ' with no old item, keeps it.
            If e.OldSelection IsNot Nothing Then
                If e.NewSelection IsNot e.OldSelection Then ClearError()
            End If
        End Sub
#End Region

#Region "Methods"
        ''' <summary> Set the current <see cref="PropertyGrid"/> error to display by. </summary>
        Public Sub SetError(strError As String, Optional strColumnDescription As String = "")
            ' The message is "Error: ", then strError passed through SwString.StrEnsureSuffix with
            ' ".", then " Value has been reset.", then the column description after a blank line
            ' when it is not blank. The NewLine pairs become separate lines in
            ' AutoSizeDescriptionToText.
            PropertyGridError = "Error: " & SwString.StrEnsureSuffix(strError, ".", False) & " Value has been reset." & SwString.IIf(Not String.IsNullOrWhiteSpace(strColumnDescription), ControlChars.NewLine & ControlChars.NewLine & strColumnDescription, "")

            If PropertyGrid IsNot Nothing Then
                ' Red help-pane colours mark the error state until ClearError restores the system
                ' colours.
                PropertyGrid.HelpBackColor = Color.Red
                PropertyGrid.HelpForeColor = Color.White
                Dim objAction As New Action(Sub() PropertyGrid.Refresh())
                ' The refresh is requested through SwObjectExtensions.PerformThreadSafeUiUpdates.
                ' GetDescription returns the error text while it is set.
                SwObjectExtensions.PerformThreadSafeUiUpdates(PropertyGrid, objAction, True)
            End If
        End Sub

        ''' <summary> Clear the current <see cref="PropertyGridError"/>. </summary>
        Public Sub ClearError()
            ' Returning early when no error is set avoids resetting colours and refreshing the
            ' grid on every selection change.
            If PropertyGridError = String.Empty Then Return
            PropertyGridError = String.Empty

            If PropertyGrid IsNot Nothing Then
                PropertyGrid.HelpBackColor = SystemColors.Control
                PropertyGrid.HelpForeColor = SystemColors.ControlText
                Dim objAction As New Action(Sub() PropertyGrid.Refresh())
                SwObjectExtensions.PerformThreadSafeUiUpdates(PropertyGrid, objAction, True)
            End If
        End Sub

        Public Sub ResizeForLastDescription()
            ' Does nothing while no grid is attached.
            If PropertyGrid Is Nothing Then Return
            SwPropertyGrid.AutoSizeDescriptionToText(PropertyGrid, LastDescription)
        End Sub

        ''' <summary> Returns the <see cref="PropertyDescriptor.Category"/> for <paramref name="propDescriptor"/>. </summary>
        Protected Overridable Function GetCategoryForProperty(propDescriptor As PropertyDescriptor) As String
            ' These overridables are the per-property hooks for subclasses. By default they return
            ' the reflected descriptor's own values and are reached through the private
            ' IDynamicPropertyAttributes implementations below.
            Return propDescriptor.Category
        End Function

        ''' <summary> Returns the <see cref="PropertyDescriptor.Description"/> for <paramref name="propDescriptor"/>. </summary>
        Protected Overridable Function GetDescriptionForProperty(propDescriptor As PropertyDescriptor) As String
            Return propDescriptor.Description
        End Function

        ''' <summary> Returns the <see cref="PropertyDescriptor.DisplayName"/> for <paramref name="propDescriptor"/>. </summary>
        Protected Overridable Function GetDisplayNameForProperty(propDescriptor As PropertyDescriptor) As String
            Return propDescriptor.DisplayName
        End Function

        ''' <summary> Override in subclasses to control if <paramref name="propDescriptor"/> is readonly for a specific <paramref name="propDescriptor"/>. </summary>
        Protected Overridable Function IsPropertyReadOnlyInGrid(propDescriptor As PropertyDescriptor) As Boolean
            ' Read-only if the declared property is, or if ImmutableIsReadOnly is true and the
            ' property is not marked mutable. Example: a subclass returning True from
            ' ImmutableIsReadOnly leaves only SwMutableAttribute(True) properties editable.
            Return propDescriptor.IsReadOnly OrElse (Not Mutable(propDescriptor) AndAlso ImmutableIsReadOnly())
        End Function

        ''' <summary> Returns if <paramref name="propDescriptor"/> value should be serialized for a specific <paramref name="component"/>. </summary>
        Protected Overridable Function ShouldSerializeValue(component As Object, propDescriptor As PropertyDescriptor) As Boolean
            Return propDescriptor.ShouldSerializeValue(component)
        End Function

        ''' <summary> Returns if <paramref name="propDescriptor"/> is visible in <see cref="PropertyGrid"/>. </summary>
        Protected Overridable Function PropertyVisibleInPropertyGrid(propDescriptor As PropertyDescriptor) As Boolean
            ' By default every property is shown. GetPropertiesFiltered consults this unless the
            ' caller asked for all properties.
            Return True
        End Function

        Private Function GetCategory(propDescriptor As PropertyDescriptor) As String Implements IDynamicPropertyAttributes.GetCategory
            Return GetCategoryForProperty(propDescriptor)
        End Function

        Private Function GetDescription(propDescriptor As PropertyDescriptor) As String Implements IDynamicPropertyAttributes.GetDescription
            Dim strDescription As String = String.Empty

            ' A pending error replaces the description of every property.
            If String.IsNullOrEmpty(PropertyGridError) Then
                strDescription = GetDescriptionForProperty(propDescriptor)
            Else
                strDescription = PropertyGridError
            End If

            ' The pane is resized only when the text changes, so repeated queries for the same
            ' description do not relayout the grid. LastDescription is updated only while a grid
            ' is attached.
            If strDescription <> LastDescription AndAlso PropertyGrid IsNot Nothing Then
                SwPropertyGrid.AutoSizeDescriptionToText(PropertyGrid, strDescription)
                LastDescription = strDescription
            End If

            Return strDescription
        End Function

        Private Function GetDisplayName(propDescriptor As PropertyDescriptor) As String Implements IDynamicPropertyAttributes.GetDisplayName
            Return GetDisplayNameForProperty(propDescriptor)
        End Function

        Private Function GetReadOnly(propDescriptor As PropertyDescriptor) As Boolean Implements IDynamicPropertyAttributes.GetReadOnly
            ' propDescriptor is the wrapper's reflected descriptor, so its IsReadOnly is the
            ' declared state, not the wrapper's combined one.
            Return IsPropertyReadOnlyInGrid(propDescriptor)
        End Function

        ''' <summary> Returns the truth value of the <see cref="SwMutableAttribute.IsMutable"/> value associated to <paramref name="propDescriptor"/>. </summary>
        Protected Function Mutable(propDescriptor As PropertyDescriptor) As Boolean
            ' When the attribute lookup yields Nothing, the property counts as not mutable.
            Dim objAttribute As SwMutableAttribute = CType(propDescriptor.Attributes(GetType(SwMutableAttribute)), SwMutableAttribute)
            If objAttribute IsNot Nothing Then
                Return objAttribute.IsMutable
            Else
                Return False
            End If
        End Function

        ''' <summary> Raises the PropertyChanged event, if present. </summary>
        Private Sub RaisePropertyChangedEvent(propDescriptor As PropertyDescriptor) Implements IDynamicPropertyAttributes.RaisePropertyChangedEvent
            ' Uses the reflected property's name, so listeners see the declared property name.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propDescriptor.Name))
        End Sub

        ''' <summary> A custom defined method to determine if an object should be serialized, used when not implementing IXmlSerializable. </summary>
        Private Function SerializeProperty(component As Object, propDescriptor As PropertyDescriptor) As Boolean Implements IDynamicPropertyAttributes.SerializeProperty
            Return ShouldSerializeValue(component, propDescriptor)
        End Function

        ''' <summary> Determines if a property has a "default value" (i.e. does not need to be serialized) for a specific <paramref name="component"/>. </summary>
        Protected Overridable Function PropertyHasDefaultValue(component As Object, propDescriptor As PropertyDescriptor) As Boolean
            ' The inverse of ShouldSerializeValue on the reflected descriptor.
            Return Not propDescriptor.ShouldSerializeValue(component)
        End Function

        ''' <summary> Returns the truth value if the object has to be treated as ReadOnly. </summary>
        Public Overridable Function ImmutableIsReadOnly() As Boolean
            ' The default keeps properties without SwMutableAttribute editable. Overriding it to
            ' return True locks them through IsPropertyReadOnlyInGrid.
            Return False
        End Function
#End Region

#Region "INotifyPropertyChanged"
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
#End Region

#Region "ICustomTypeDescriptor"
        ' When this class is marked as a TypeDescriptionProvider, These methods 
        ' simply forward to the default TypeDescriptor for the requested
        ' information.
        Private Function GetAttributes() As System.ComponentModel.AttributeCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetAttributes
            ' Passing True for noCustomTypeDesc makes TypeDescriptor bypass this
            ' ICustomTypeDescriptor implementation. Otherwise each of these forwards would call
            ' straight back into itself.
            Return TypeDescriptor.GetAttributes(Me, True)
        End Function

        Private Function GetClassName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetClassName
            Return TypeDescriptor.GetClassName(Me, True)
        End Function

        Private Function GetComponentName() As String Implements System.ComponentModel.ICustomTypeDescriptor.GetComponentName
            Return TypeDescriptor.GetComponentName(Me, True)
        End Function

        Private Function GetConverter() As System.ComponentModel.TypeConverter Implements System.ComponentModel.ICustomTypeDescriptor.GetConverter
            Return TypeDescriptor.GetConverter(Me, True)
        End Function

        Private Function GetDefaultEvent() As System.ComponentModel.EventDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultEvent
            Return TypeDescriptor.GetDefaultEvent(Me, True)
        End Function

        Private Function GetDefaultProperty() As System.ComponentModel.PropertyDescriptor Implements System.ComponentModel.ICustomTypeDescriptor.GetDefaultProperty
            Return TypeDescriptor.GetDefaultProperty(Me, True)
        End Function

        Private Function GetEditor(editorBaseType As System.Type) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetEditor
            Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
        End Function

        Private Function GetEvents() As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, True)
        End Function

        Private Function GetEvents(attributes() As System.Attribute) As System.ComponentModel.EventDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me, attributes, True)
        End Function

        Private Function GetProperties() As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
            ' The parameterless overload always filters to grid-visible properties.
            Return GetPropertiesFiltered(TypeDescriptor.GetProperties(Me, True), True)
        End Function

        Private Function GetProperties(attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection Implements System.ComponentModel.ICustomTypeDescriptor.GetProperties
            ' Return VeltaLiaDynamicPropertyAttributesDescriptors for the properties. 
            If attributes.Contains(SwGetAllPropertiesEvenIfNotInPropGridAttribute.Yes) Then Return GetPropertiesFiltered(TypeDescriptor.GetProperties(Me, attributes, True), False)
            ' Reached unless the array contains
            ' SwGetAllPropertiesEvenIfNotInPropGridAttribute.Yes, in which case the line above
            ' skips the visibility filter. The attribute filter passed to TypeDescriptor applies
            ' in both cases.
            Return GetPropertiesFiltered(TypeDescriptor.GetProperties(Me, attributes, True), True)
        End Function

        Private Function GetPropertiesFiltered(propertyDescriptorCollection As PropertyDescriptorCollection, boolFilterToVisibleInGrid As Boolean) As PropertyDescriptorCollection
            Dim objNewProperties As New List(Of PropertyDescriptor)

            For Each objPropertyDescriptor As PropertyDescriptor In propertyDescriptorCollection
                ' Nothing entries in the source collection are skipped.
                If objPropertyDescriptor Is Nothing Then Continue For
                If boolFilterToVisibleInGrid AndAlso Not PropertyVisibleInPropertyGrid(objPropertyDescriptor) Then Continue For
                ' Every kept descriptor is wrapped with Me as owner, so metadata, read-only state
                ' and serialization questions come back to this object. Each call builds a new
                ' collection holding only wrappers.
                objNewProperties.Add(New VeltaLiaDynamicPropertyAttributesDescriptor(Me, objPropertyDescriptor))
            Next

            Return New PropertyDescriptorCollection(objNewProperties.ToArray())
        End Function

        Private Function GetPropertyOwner(pd As System.ComponentModel.PropertyDescriptor) As Object Implements System.ComponentModel.ICustomTypeDescriptor.GetPropertyOwner
            ' Reports this object as owner for any descriptor it is asked about, wrappers
            ' included.
            Return Me
        End Function
#End Region

    End Class 'PropertyGridObject

    ''' <summary> An object with <see cref="System.ComponentModel.Attribute"/>s that can change. </summary>
    Public Interface IDynamicPropertyAttributes

        ''' <summary>
        ''' Callbacks that VeltaLiaDynamicPropertyAttributesDescriptor makes on its owner, each
        ''' receiving the reflected descriptor of the property concerned.
        ''' </summary>
        Function GetDisplayName(propDescriptor As PropertyDescriptor) As String
        Function GetCategory(propDescriptor As PropertyDescriptor) As String
        Function GetDescription(propDescriptor As PropertyDescriptor) As String
        ''' <summary>
        ''' The wrapper ORs this with any SwReadOnlyInPropertyGrid attribute.
        ''' </summary>
        Function GetReadOnly(propDescriptor As PropertyDescriptor) As Boolean
        ''' <summary>
        ''' Answers the wrapper's ShouldSerializeValue, receiving the component being asked about.
        ''' </summary>
        Function SerializeProperty(component As Object, propDescriptor As PropertyDescriptor) As Boolean
        ''' <summary>
        ''' The wrapper calls this after each SetValue, on the component that received the value
        ''' when it implements this interface.
        ''' </summary>
        Sub RaisePropertyChangedEvent(propDescriptor As PropertyDescriptor)

    End Interface

#End Region

End Class
