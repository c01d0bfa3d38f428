' Holds one Double rate per tax category, keyed by the category enumeration, and moves the set to
' and from XML. Initialize gives Material, Labor, SubContractor and Expenses the same starting
' rate. SaveToXml writes one TaxRate child per key holding the category name and value.
' LoadFromXml clears the dictionary and rebuilds it from those children, so a saved set reloads
' with the same keys.
Imports Aldenor.CodeUtility.SwReflection
Imports Aldenor.Enumeration
Imports Aldenor.Xml

''' <summary>
''' VeltaLiaEstimateTaxRates defines a group of tax rates.  The group
''' is used to define a unique tax rate for each expense cateogry.
''' </summary>
''' <remarks></remarks>
Public Class VeltaLiaEstimateTaxRates
    Inherits Dictionary(Of VeltaLiaEstimateTaxRateCategory, Double)

    '=====================================================
    ' Public routines
    '=====================================================
    Public Sub Initialize(ByVal dblDefaultRate As Double)
        ' Dictionary.Add throws ArgumentException when the key already exists, so Initialize must
        ' run on an instance that holds none of these four categories.
        Add(VeltaLiaEstimateTaxRateCategory.Material, dblDefaultRate)
        Add(VeltaLiaEstimateTaxRateCategory.Labor, dblDefaultRate)
        Add(VeltaLiaEstimateTaxRateCategory.SubContractor, dblDefaultRate)
        Add(VeltaLiaEstimateTaxRateCategory.Expenses, dblDefaultRate)
    End Sub
    Public Sub SaveToXml(ByVal xmlTaxRates As System.Xml.XmlElement)
        Dim taxRateCategory As VeltaLiaEstimateTaxRateCategory
        Dim xmlTaxRate As System.Xml.XmlElement

        For Each taxRateCategory In Keys
            xmlTaxRate = SwXml.CreateChildElementNode(xmlTaxRates, "TaxRate")
            SwXml.SetChildNodeText(xmlTaxRate, "TaxRateCategory", taxRateCategory.ToString, True)
            SwXml.SetChildNodeText(xmlTaxRate, "TaxRateValue", Me(taxRateCategory).ToString, True)
        Next
    End Sub
    Public Sub LoadFromXml(ByVal xmlTaxRates As System.Xml.XmlElement)
        Dim xmlTaxRate As System.Xml.XmlElement
        Dim taxRateCategory As VeltaLiaEstimateTaxRateCategory
        Dim dblTaxRateValue As Double

        ' Clearing first makes the result depend only on the XML, so categories missing from the
        ' element are absent afterwards rather than kept from earlier.
        Clear()

        For Each xmlTaxRate In xmlTaxRates.SelectNodes("TaxRate")
            ' Unknown is passed as the fallback category for text that is missing (read as an
            ' empty string) or does not parse.
            taxRateCategory = SwEnum.Parse( _
                                               Of VeltaLiaEstimateTaxRateCategory)(SwXml.GetChildNodeText(xmlTaxRate, _
                                                                                                      "TaxRateCategory", _
                                                                                                      ""), _
                                                                              VeltaLiaEstimateTaxRateCategory.Unknown)


            ' Unknown categories are skipped, and for a repeated category the first element wins;
            ' for example, Labor 0.05 followed by Labor 0.07 leaves Labor at 0.05, and a missing
            ' TaxRateValue stores 0.
            If taxRateCategory = VeltaLiaEstimateTaxRateCategory.Unknown OrElse ContainsKey(taxRateCategory) Then
                '
                ' Do nothing
                '
            Else
                '
                ' Store
                '
                Me.Add(taxRateCategory, SwXml.GetChildNodeTextAsDouble(xmlTaxRate, "TaxRateValue", 0))
            End If
        Next
    End Sub
End Class
