' Maps and compares tax data for one site. The constructor binds link mappers for
' ImporterMain.siteno: three map C_Vattable to tax_rule_groups, tax_rules and taxes, and one maps
' C_Country to countries. Setup calls retrieve on each mapper with the context it receives. The
' private helpers flatten an XElement into a lowercase name-to-value dictionary, drop the id and
' date entries, normalise rate, and compare the results. FindInWeb and GetOnWeb use this to find a
' list element whose content matches regardless of its id.
Imports melredor.App
Imports melredor.Common
Imports melredor.DD
Imports melredor

Namespace Prestashop

    Partial Public Class PrestashopTaxes
        Inherits WSItemBase


        Public MappingTaxRuleGroup As Core_Prestashop_LinkMapper(Of C_Vattable)
        Public MappingTax As Core_Prestashop_LinkMapper(Of C_Vattable)

        Public MappingTaxRule As Core_Prestashop_LinkMapper(Of C_Vattable)
        Public MappingCountry As Core_Prestashop_LinkMapper(Of C_Country)


        Public Sub New(ByVal main As Prestashop)
            MyBase.New(main)
            Title = "Taxes"
            MappingTaxRuleGroup = New Core_Prestashop_LinkMapper(Of C_Vattable)("C_Vattable", "tax_rule_groups", ImporterMain.siteno)
            MappingTaxRule = New Core_Prestashop_LinkMapper(Of C_Vattable)("C_Vattable", "tax_rules", ImporterMain.siteno)
            MappingTax = New Core_Prestashop_LinkMapper(Of C_Vattable)("C_Vattable", "taxes", ImporterMain.siteno)
            MappingCountry = New Core_Prestashop_LinkMapper(Of C_Country)("C_Country", "countries", ImporterMain.siteno)
        End Sub

        Public Overrides Sub Setup(ddx As MelreDorContext)
            MappingTaxRuleGroup.retrieve(ddx)
            MappingTaxRule.retrieve(ddx)
            MappingTax.retrieve(ddx)

            MappingCountry.retrieve(ddx)
        End Sub

        ''' <summary>
        ''' Brackets are replaced before truncating, so length counts the expanded text. For
        ''' example, "a&gt;b" with length 6 becomes "amore thanb", then "amore ".
        ''' </summary>
        Private Function cleanupname(n As String, length As Integer) As String
            n = n.Replace(">", "more than")
            n = n.Replace("<", "less than")
            n = Microsoft.VisualBasic.Left(n, length)
            Return n
        End Function

        Private Function XElementToDictionary(el As XElement) As Dictionary(Of String, String)

            Dim dict As New Dictionary(Of String, String)

            ' Descendants includes nested levels, so a parent element also gets an entry whose
            ' value is all its children's text joined. A repeated name keeps its last value, and
            ' names include any namespace in braces.
            For Each subel As XElement In el.Descendants

                dict(subel.Name.ToString.ToLowerInvariant) = subel.Value.ToLowerInvariant

            Next

            Return dict
        End Function

        Public Function AreEqual(ByVal x As Dictionary(Of String, String), ByVal y As Dictionary(Of String, String)) As Boolean
            'quick check, verify counts
            If x.Count <> y.Count Then Return False

            'get the exceptions from each side, if any exist, then verify for extra
            If x.Keys.Except(y.Keys).Any() Then Return False
            If y.Keys.Except(x.Keys).Any() Then Return False

            'compare each key,value pair
            For Each kvp In x
                ' Ordinal, case-sensitive comparison. The values coming from XElementToDictionary
                ' are already lowercased, so case never decides a match there.
                If kvp.Value.Equals(y(kvp.Key)) = False Then Return False
            Next
            Return True
        End Function


        Private Function Same(A As XElement, B As XElement) As Boolean
            Dim dA As Dictionary(Of String, String) = XElementToDictionary(A)
            Dim dB As Dictionary(Of String, String) = XElementToDictionary(B)

            ' Removes id and both date entries so records that differ only in those still match on
            ' the rest of their content.
            Dim cleanup = Sub(ByRef temp As Dictionary(Of String, String))
                              If temp.ContainsKey("id") Then temp.Remove("id")

                              If temp.ContainsKey("date_add") Then temp.Remove("date_add")
                              If temp.ContainsKey("date_upd") Then temp.Remove("date_upd")

                              Dim f As Decimal = 0
                              ' Rates are rounded to two places in the invariant culture, so
                              ' "20.000000" and "20" both become "20.00". Rates differing only
                              ' after the second decimal count as equal. A rate that does not
                              ' parse is compared as it stands.
                              If temp.ContainsKey("rate") AndAlso Decimal.TryParse(temp("rate"), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, f) Then temp("rate") = f.ToString("n2", System.Globalization.CultureInfo.InvariantCulture)
                          End Sub

            cleanup(dA)
            cleanup(dB)

            Return AreEqual(dA, dB)
        End Function


        Private Function FindInWeb(target As XElement, lst As List(Of XElement)) As Boolean
            For Each el As XElement In lst
                If Same(el, target) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' The result is rebuilt from the list element, so unlike the copy compared in Same it
        ''' still holds id and the date entries. Returns Nothing when no element matches.
        ''' </summary>
        Private Function GetOnWeb(target As XElement, lst As List(Of XElement)) As Dictionary(Of String, String)
            For Each el As XElement In lst
                If Same(el, target) Then
                    Return XElementToDictionary(el)
                End If
            Next
            Return Nothing
        End Function


        Public Overrides Sub Cleanup(ddx As MelreDorContext)

        End Sub

    End Class

End Namespace
