Imports melredor.App
Imports melredor.Common
Imports melredor

Namespace Prestashop

    Partial Public Class PrestashopTaxes

        ''' <summary>
        ''' Exports every output and exempt VAT type as a tax (its rate), a tax rule group of the same
        ''' name and a tax rule binding the two for the shop's default country; the product export
        ''' sets each product's tax rule group from its sales VAT type.
        ''' </summary>
        Public Overrides Sub Run(ddx As MelreDorContext)
            Dim cfg = ImporterMain.Resolve(Of PrestashopConfig).Mapping
            Dim country As String = If(cfg.ContainsKey("PS_COUNTRY_DEFAULT"), cfg("PS_COUNTRY_DEFAULT"), "1")
            Dim list = C_Vattable.OutputAndExempt(ddx)

            RemoveNotExistOnWeb(MappingTax, ddx, "tax", "taxes")
            RemoveNotExistOnWeb(MappingTaxRuleGroup, ddx, "tax_rule_group", "tax_rule_groups")
            RemoveNotExistOnWeb(MappingTaxRule, ddx, "tax_rule", "tax_rules")

            Dim n = 0
            For Each v In list
                n += 1
                RaiseItemProgress(list.Count, n, v.description)
                Dim taxdoc As XDocument = <?xml version="1.0" encoding="UTF-8"?>
                                          <prestashop xmlns:xlink="http://www.w3.org/1999/xlink">
                                              <tax>
                                                  <rate><%= v.rate.ToString("0.000", Globalization.CultureInfo.InvariantCulture) %></rate>
                                                  <active>1</active>
                                                  <name><language id="1"><%= cleanupname(v.description, 32) %></language></name>
                                              </tax>
                                          </prestashop>
                AddUpdateXML(MappingTax, ddx, If(MappingTax.ContainsKey(v.vatno), MappingTax(v.vatno), Nothing), v.vatno, taxdoc, "tax", "taxes")

                Dim groupdoc As XDocument = <?xml version="1.0" encoding="UTF-8"?>
                                            <prestashop xmlns:xlink="http://www.w3.org/1999/xlink">
                                                <tax_rule_group>
                                                    <name><%= cleanupname(v.description, 64) %></name>
                                                    <active>1</active>
                                                </tax_rule_group>
                                            </prestashop>
                AddUpdateXML(MappingTaxRuleGroup, ddx, If(MappingTaxRuleGroup.ContainsKey(v.vatno), MappingTaxRuleGroup(v.vatno), Nothing), v.vatno, groupdoc, "tax_rule_group", "tax_rule_groups")

                If MappingTax.ContainsKey(v.vatno) AndAlso MappingTaxRuleGroup.ContainsKey(v.vatno) Then
                    Dim ruledoc As XDocument = <?xml version="1.0" encoding="UTF-8"?>
                                               <prestashop xmlns:xlink="http://www.w3.org/1999/xlink">
                                                   <tax_rule>
                                                       <id_tax_rules_group><%= MappingTaxRuleGroup(v.vatno) %></id_tax_rules_group>
                                                       <id_country><%= country %></id_country>
                                                       <id_tax><%= MappingTax(v.vatno) %></id_tax>
                                                   </tax_rule>
                                               </prestashop>
                    AddUpdateXML(MappingTaxRule, ddx, If(MappingTaxRule.ContainsKey(v.vatno), MappingTaxRule(v.vatno), Nothing), v.vatno, ruledoc, "tax_rule", "tax_rules")
                End If
                If ImporterMain.cts.IsCancellationRequested Then Return
            Next
        End Sub

    End Class

End Namespace
