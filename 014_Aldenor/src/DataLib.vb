Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms

Public Class SwCollectionTypeConverter
    Inherits TypeConverter

    Public Overrides Function ConvertTo(context As ITypeDescriptorContext, culture As System.Globalization.CultureInfo, value As Object, destinationType As System.Type) As Object
        ' Only a non-null ICollection value being shown as text is summarised. Anything else,
        ' including a missing property descriptor, goes to the base converter.
        If context IsNot Nothing AndAlso context.PropertyDescriptor IsNot Nothing AndAlso value IsNot Nothing AndAlso GetType(ICollection).IsAssignableFrom(value.GetType()) AndAlso destinationType Is GetType(String) Then
            ' Get the collection atribute, if one has been specified for this property
            Dim collectionAtt = context.PropertyDescriptor.Attributes.OfType(Of CollectionItemDescriptionAttribute).FirstOrDefault()
            ' Default to using "item" if there is no attribute
            If collectionAtt Is Nothing Then collectionAtt = New CollectionItemDescriptionAttribute("item")

            ' Get the collection object and item description
            Dim objCollection = CType(value, ICollection)
            ' For example, a count of 1 gives "(1 item)", while 0 or 3 give "(0 items)" or "(3
            ' items)".
            Dim strDescription = collectionAtt.GetDescriptionString(objCollection.Count)

            ' Return a string with the item count in brackets, along with the item description
            Return String.Format("({0} {1})", objCollection.Count, strDescription)
        End If

        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

    ''' <summary>
    ''' Represents an attribute that can be added to collection properties in classes to identify what constitutes an item in the collection.
    ''' </summary>
    Public Class CollectionItemDescriptionAttribute
        Inherits Attribute

        Private ReadOnly CollectionItemDescription As String
        Private ReadOnly CollectionItemDescriptionPlural As String

        ''' <summary>
        ''' Initializes a new instance of the <see cref="CollectionItemDescriptionAttribute" /> class.
        ''' </summary>
        ''' <param name="strCollectionItemDescription">The item description for the collection (i.e. what constitutes an item in the collection).</param>
        ''' <param name="strCollectionItemDescriptionPlural">The plural item description for the collection. If this parameter is not specified then the 'strCollectionItemDescription' parameter is combined with "s" to form the plural item description.</param>
        Public Sub New(strCollectionItemDescription As String, Optional strCollectionItemDescriptionPlural As String = "")
            CollectionItemDescription = strCollectionItemDescription
            ' An empty plural falls back to the singular plus "s". Irregular plurals need the
            ' second argument, e.g. New CollectionItemDescriptionAttribute("entry", "entries").
            CollectionItemDescriptionPlural = If(strCollectionItemDescriptionPlural = String.Empty, strCollectionItemDescription & "s", strCollectionItemDescriptionPlural)
        End Sub

        ''' <summary>
        ''' Gets a string to representing the item within the collection, singular or plural (depending on the <paramref name="intCount" /> count).
        ''' </summary>
        ''' <param name="intCount">The count of the collection (used to determine if the description should be singular or pliural).</param>
        ''' <returns>
        ''' The item description (singular or plural)
        ''' </returns>
        Public Function GetDescriptionString(intCount As Integer) As String
            ' Only a count of exactly 1 is singular, so zero uses the plural.
            Return If(intCount = 1, CollectionItemDescription, CollectionItemDescriptionPlural)
        End Function

    End Class

End Class

' Declare class
Public Class SwPropertyGridSorter
    Inherits ExpandableObjectConverter

    ' return true for this method
    Public Overloads Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overloads Overrides Function GetProperties(context As System.ComponentModel.ITypeDescriptorContext, _
       value As Object, attributes() As Attribute) As PropertyDescriptorCollection
        Dim pd As PropertyDescriptorCollection
        ' The grid's attribute filter is applied before ordering, so hidden properties never reach
        ' the sort list.
        pd = TypeDescriptor.GetProperties(value, attributes)
        Dim propertyOrder As ArrayList = New ArrayList

        Dim propDescriptor As PropertyDescriptor
        For Each propDescriptor In pd
            Dim attr As System.Attribute = propDescriptor.Attributes(GetType(SwPropertyOrderAttribute))
            If (IsNothing(attr)) = False Then
                Dim orderAttribute As SwPropertyOrderAttribute = CType(attr, SwPropertyOrderAttribute)
                propertyOrder.Add(New PropertyOrderPair(propDescriptor.Name, orderAttribute.Order))
            Else
                ' Integer.MaxValue places unordered properties after every ordered one. Among
                ' themselves, CompareTo then sorts them by name.
                propertyOrder.Add(New PropertyOrderPair(propDescriptor.Name, Integer.MaxValue))
            End If
        Next propDescriptor
        propertyOrder.Sort()
        Dim orderedProperties As ArrayList = New ArrayList
        Dim pair As PropertyOrderPair
        For Each pair In propertyOrder
            orderedProperties.Add(pair.Name)
        Next pair

        ' The names array fixes the final order, and every descriptor in pd appears in it.
        Return pd.Sort(CType(orderedProperties.ToArray(GetType(String)), String()))
    End Function

End Class

''' <summary>
''' Only one order attribute per property, so the lookup by type in GetProperties finds at most one.
''' </summary>
<AttributeUsage(AttributeTargets.Property, AllowMultiple:=False)> _
Public Class SwPropertyOrderAttribute
    Inherits Attribute
    Private _order As Integer

    Public Sub New(order As Integer)
        _order = order
    End Sub

    Public ReadOnly Property Order() As Integer
        Get
            Return _order
        End Get
    End Property
End Class

Public Class PropertyOrderPair
    Implements IComparable

    Private _order As Integer
    Private _name As String

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Public Sub New(name As String, order As Integer)
        MyBase.New()
        _order = order
        _name = name
    End Sub

    ''' <summary>
    ''' Lower Order comes first, and equal Order falls back to String.Compare on the name. Any
    ''' object that is not a PropertyOrderPair makes the cast throw.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim otherOrder As Integer = CType(obj, PropertyOrderPair)._order
        If otherOrder = _order Then
            Dim otherName As String = CType(obj, PropertyOrderPair)._name
            Return String.Compare(_name, otherName)
        Else
            ' Comparing instead of subtracting avoids overflow when one side is Integer.MaxValue
            ' and the other is negative.
            If otherOrder > _order Then
                Return -1
            Else
                Return 1
            End If
        End If
    End Function

End Class

Public Class SwToolStripMonthCalendar
    Inherits ToolStripControlHost

    Public Event DateChanged As DateRangeEventHandler

    Public ReadOnly Property MonthCalendar() As MonthCalendar
        Get
            Return TryCast(Control, MonthCalendar)
        End Get
    End Property

    Public Property SelectedDate() As Date
        Get
            Return MonthCalendar.SelectionStart
        End Get
        Set(ByVal value As Date)
            MonthCalendar.SelectionStart = value
        End Set
    End Property

    Public Sub New()
        MyBase.New(New MonthCalendar())
        ' Single-day selection keeps SelectionStart equal to the whole selection, so SelectedDate
        ' loses nothing.
        MonthCalendar.MaxSelectionCount = 1
    End Sub

    ''' <summary>
    ''' The host calls this when the calendar is attached and OnUnsubscribeControlEvents when it is
    ''' released. The AddHandler and RemoveHandler pair must stay matched.
    ''' </summary>
    Protected Overrides Sub OnSubscribeControlEvents(ByVal control As Control)
        MyBase.OnSubscribeControlEvents(control)
        Dim monthCalendarControl As MonthCalendar = CType(control, MonthCalendar)
        AddHandler monthCalendarControl.DateChanged, AddressOf MonthCalendar_DateChanged
    End Sub

    Protected Overrides Sub OnUnsubscribeControlEvents(ByVal control As Control)
        MyBase.OnUnsubscribeControlEvents(control)
        Dim monthCalendarControl As MonthCalendar = CType(control, MonthCalendar)
        RemoveHandler monthCalendarControl.DateChanged, AddressOf MonthCalendar_DateChanged
    End Sub

    Private Sub MonthCalendar_DateChanged(ByVal sender As Object, ByVal e As DateRangeEventArgs)
        ' The sender becomes this tool strip item rather than the inner calendar, and the date
        ' range passes through unchanged.
        RaiseEvent DateChanged(Me, e)
    End Sub

End Class

Public Class SwClipboard
    ''' <summary>
    ''' Returns String.Empty on success and the exception message on any failure, so callers test
    ''' the result instead of catching.
    ''' </summary>
    Public Shared Function SetText(ByVal strText As String) As String
        Try
            My.Computer.Clipboard.SetText(strText)

            Return String.Empty
        Catch oEx As Exception
            Return oEx.Message
        End Try
    End Function

    ''' <summary>
    ''' Same contract as SetText: an empty string means success, and any other text is the error.
    ''' </summary>
    Public Shared Function SetData(ByVal format As String, data As Object) As String
        Try
            My.Computer.Clipboard.SetData(format, data)

            Return String.Empty
        Catch oEx As Exception
            Return oEx.Message
        End Try
    End Function
End Class
