' Supplies culture-dependent number formats and English wording (currency names for amounts
' written in words, labor/labour spelling, address field labels), chosen from the current culture
' and region held by SwGlobalization. Each shared property asks SwGlobalization again on every
' read, so results follow a culture change without any caching here. The separator and symbol
' properties all read through NumberFormat.
Namespace Globalization

	Public Class SwCulture
		Public Shared ReadOnly Property DecimalSeparator As String
			Get
				Return SwCulture.NumberFormat.NumberDecimalSeparator
			End Get
		End Property
		Public Shared ReadOnly Property GroupSeparator As String
			Get
				Return SwCulture.NumberFormat.NumberGroupSeparator
			End Get
		End Property
		Public Shared ReadOnly Property CurrencySymbol As String
			Get
				Return NumberFormat.CurrencySymbol
			End Get
		End Property
		Public Shared ReadOnly Property PercentageSymbol As String
			Get
				Return NumberFormat.PercentSymbol
			End Get
		End Property
		Public Shared ReadOnly Property NumberFormat As System.Globalization.NumberFormatInfo
			Get
				Return SwGlobalization.CurrentCulture.NumberFormat
			End Get
		End Property
		Public Shared ReadOnly Property DateTimeFormat As System.Globalization.DateTimeFormatInfo
			Get
				Return SwGlobalization.CurrentCulture.DateTimeFormat
			End Get
		End Property
		''' <summary>
		''' In words mode the US text is " DOLLARS AND ", which joins a whole part to a cents part
		''' followed by " CENTS" from CurrencyCentsName. Other cultures get "." instead, and the
		''' region's English currency name is moved into the cents suffix.
		''' </summary>
		Public Shared ReadOnly Property CurrencyDollarName(Optional boolFormatForWords As Boolean = False) As String
			Get
				If SwGlobalization.IsCurrentCultureUS Then
					If boolFormatForWords Then
						Return " DOLLARS AND "
					Else
						Return "Dollars"
					End If
				Else
					If boolFormatForWords Then
						Return "."
					Else
						' If CurrentRegion is Nothing, the null-conditional returns Nothing
						' instead of throwing.
						Return SwGlobalization.CurrentRegion?.CurrencyEnglishName
					End If

				End If

			End Get
		End Property
		Public Shared ReadOnly Property CurrencyCentsName(Optional ByVal boolFormatForWords As Boolean = False) As String
			Get
				If SwGlobalization.IsCurrentCultureUS Then
					If boolFormatForWords Then
						Return " CENTS"
					Else
						Return "Cents"
					End If
				Else
					If boolFormatForWords Then
						' When CurrentRegion is Nothing, String.Format renders the missing
						' argument as empty, so the result is a single space.
						Return String.Format(" {0}", SwGlobalization.CurrentRegion?.CurrencyEnglishName)
					Else
						Return ""
					End If

				End If

			End Get
		End Property

		'INTERNATIONAL ENGLISH SPELLING INCONSISTENCY: VS US AMERICAN ENGLISH (I.E. COLO(U)R OR LABO(U)R;
		Public Shared ReadOnly Property LaborOrLabour(Optional boolInitCapital As Boolean = True) As String
			Get
				If SwGlobalization.IsCurrentCultureUS Then
					If boolInitCapital Then
						Return "Labor"
					Else
						Return "labor"
					End If

				Else
					If boolInitCapital Then
						Return "Labour"
					Else
						Return "labour"
					End If

				End If

			End Get
		End Property

		''' <summary>
		''' Only the capitalised and lowercase forms are swapped, and the replacement is
		''' case-sensitive, so "LABOUR" or "LABOR" in capitals is left unchanged.
		''' </summary>
		Public Shared ReadOnly Property UpdateToLaborOrLabour(strText As String) As String
			Get
				If SwGlobalization.IsCurrentCultureUS Then
					strText = strText.Replace("Labour", "Labor")
					strText = strText.Replace("labour", "labor")
				Else
					strText = strText.Replace("Labor", "Labour")
					strText = strText.Replace("labor", "labour")
				End If

				Return strText
			End Get
		End Property

		''' <summary>
		''' GB is checked first. CA and AU both give "Town", and any other culture, the US included,
		''' falls back to "City".
		''' </summary>
		Public Shared ReadOnly Property AddressCity() As String
			Get
				If SwGlobalization.IsCurrentCultureGB Then
					Return "Post Town"
				ElseIf SwGlobalization.IsCurrentCultureCA Then
					Return "Town"
				ElseIf SwGlobalization.IsCurrentCultureAU Then
					Return "Town"
				Else
					Return "City"
				End If
			End Get
		End Property
		Public Shared ReadOnly Property AddressState() As String
			Get
				If SwGlobalization.IsCurrentCultureGB Then
					Return "County"
				ElseIf SwGlobalization.IsCurrentCultureCA Then
					Return "Province"
				ElseIf SwGlobalization.IsCurrentCultureAU Then
					Return "State"
				Else
					Return "State"
				End If
			End Get
		End Property

		''' <summary>
		''' As with the other address labels, any culture that is not GB, CA or AU, the US included,
		''' gets "Zip".
		''' </summary>
		Public Shared ReadOnly Property AddressZip() As String
			Get
				If SwGlobalization.IsCurrentCultureGB Then
					Return "Postcode"
				ElseIf SwGlobalization.IsCurrentCultureCA Then
					Return "Postal Code"
				ElseIf SwGlobalization.IsCurrentCultureAU Then
					Return "Postal Code"
				Else
					Return "Zip"
				End If
			End Get
		End Property

	End Class

End Namespace
