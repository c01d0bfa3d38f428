' Holds the three estimating tables (labor codes, point labor factors and the travel expense
' model) and moves them between a workbook, this object and XML. Initialize reads the labor codes
' and then the point labor factors from one workbook, building the factors against the codes just
' loaded. SaveToXml and LoadFromXml walk the public read-write properties by reflection and give
' each one its own element through InvokePropertyMethod, so each property's type does its own
' serialization.
Imports System.Reflection

Imports Aldenor.Data
Imports Aldenor.IO

Imports Aldenor.Qt.Node.Parts
Imports Aldenor.Xml

''' <summary>
''' Class <CODE>VeltaLiaEstimateModel</CODE>
''' </summary>
Public Class VeltaLiaEstimateModel

#Region " Data Members "
	Private mvarLaborCodes As New VeltaLiaLaborCodeList
	Private mvarPointLaborFactors As New VeltaLiaEngineeringPointLaborFactors
	Private mvarTravelExpenseModel As New VeltaLiaEstimateTravelExpenseModel
#End Region

#Region " Properties "
	Public Property LaborCodes() As VeltaLiaLaborCodeList
		Get
			Return mvarLaborCodes
		End Get
		Set(ByVal Value As VeltaLiaLaborCodeList)
			mvarLaborCodes = Value
		End Set
	End Property

	Public Property PointLaborFactors() As VeltaLiaEngineeringPointLaborFactors
		Get
			Return mvarPointLaborFactors
		End Get
		Set(ByVal Value As VeltaLiaEngineeringPointLaborFactors)
			mvarPointLaborFactors = Value
		End Set
	End Property

	Public Property TravelExpenseModel() As VeltaLiaEstimateTravelExpenseModel
		Get
			Return mvarTravelExpenseModel
		End Get
		Set(ByVal Value As VeltaLiaEstimateTravelExpenseModel)
			mvarTravelExpenseModel = Value
		End Set
	End Property
#End Region

#Region " Methods "
	''' <summary>
	''' This method reads the base labor codes available for technicians. Returns the error
	''' message when a worksheet cannot be read, otherwise an empty string.
	''' </summary>
	Public Function Initialize() As String

		Dim dbFileName As String
		' The workbook is looked up under the application folder, so it must be present in
		' Resources\Databases there.
		dbFileName = SwFile.ApplicationPathWithTrailingSlash() & "Resources\Databases\Category Labor Codes.xls"

		Dim db As New SwDbConnection(dbFileName)

		' Read the Category Labor Codes file
		Dim sql As String = "SELECT * FROM [LaborCodes$]"
		' Both reads share this string; a failed read returns a Nothing table and leaves the
		' reason here.
		Dim errorMessage As String = String.Empty
		Dim dt As System.Data.DataTable = db.ExecuteDataTable(sql, "LaborCodes", errorMessage)
		' If the labor codes cannot be read, the factors are not read either and errorMessage is
		' returned to the caller.
		If dt Is Nothing Then Return errorMessage

		Me.LaborCodes.LoadFromDataTable(dt)

		' Read the Point Labor Factors
		sql = "SELECT * FROM [PointLaborFactors$]"
		Dim dtPointLabor As System.Data.DataTable = db.ExecuteDataTable(sql, "PointLaborFactors", errorMessage)
		If dtPointLabor Is Nothing Then Return errorMessage

		' The labor codes are passed in, so they must be loaded first, and the factors are only
		' read once the codes succeeded.
		Me.PointLaborFactors.LoadFromDataTable(dtPointLabor, Me.LaborCodes)

		Return String.Empty
	End Function

	Public Sub SaveToXml(ByVal xmlProperties As System.Xml.XmlElement)
		Dim xmlNode As System.Xml.XmlElement
		Dim xmlChild As System.Xml.XmlElement
		xmlNode = SwXml.CreateChildElementNode(xmlProperties, "EstimateModel")

		' Each public read-write property gets a child element named after it, so renaming a
		' property changes the element name LoadFromXml looks for.
		For Each prop As PropertyInfo In Me.GetType().GetProperties()

			If Not prop.CanRead OrElse Not prop.CanWrite Then Continue For
			xmlChild = SwXml.CreateChildElementNode(xmlNode, prop.Name)
			Me.InvokePropertyMethod(prop, "SaveToXml", New Object() {xmlChild})
		Next

	End Sub

	Public Sub LoadFromXml(ByVal xmlProperties As System.Xml.XmlElement)


		Dim xmlNode As System.Xml.XmlElement
		Dim xmlChild As System.Xml.XmlElement
		xmlNode = DirectCast(xmlProperties.SelectSingleNode("EstimateModel"), System.Xml.XmlElement)
		' Without an EstimateModel element, the current values stay unchanged.
		If xmlNode Is Nothing Then Exit Sub

		For Each prop As PropertyInfo In Me.GetType().GetProperties()

			If Not prop.CanRead OrElse Not prop.CanWrite Then Continue For

			xmlChild = DirectCast(xmlNode.SelectSingleNode(prop.Name), System.Xml.XmlElement)

			' XML lacking this property's element leaves that property as it is.
			If xmlChild Is Nothing Then Continue For

			' LoadFromXml is called on the existing property value, filling it in place rather
			' than replacing it with a new object.
			Me.InvokePropertyMethod(prop, "LoadFromXml", New Object() {xmlChild})
		Next

	End Sub

	Private Sub InvokePropertyMethod(ByVal prop As PropertyInfo, ByVal strMethodName As String, ByVal parameters() As Object)


		Dim types As New List(Of System.Type)
		For Each obj As Object In parameters
			types.Add(obj.GetType())
		Next


		' The method is matched by name and by the runtime types of the arguments, here
		' XmlElement; a property whose type has no such public method is skipped silently.
		Dim methodInfo As System.Reflection.MethodInfo = prop.PropertyType.GetMethod(strMethodName, types.ToArray())
		If methodInfo Is Nothing Then Exit Sub

		Dim value As Object = prop.GetValue(Me, Nothing)
		methodInfo.Invoke(value, parameters)

	End Sub
#End Region

End Class
