' Builds variant stock items for a master item from the combinations of its attribute values.
' CreateMatrix turns each attribute's values into AtrAndVal records and passes the per-attribute
' lists to CartesianProduct. Each resulting combination goes into a MatrixItem, which builds the
' code suffix and description suffix. Combinations already covered by a Stock_Combination of the
' master are skipped. Every other combination becomes a new Stmaster with a unique stock code and
' barcode, based on the master through TransferBasedOn and registered as one of its combinations,
' and the count of new items is returned.
Namespace Stock
Public Class CreateProductMatrix

    Private Class AtrAndVal
        Public AttributeNo As Integer
        Public AttribueValueNo As Integer
        Public AttributeName As String
        Public AttributeValueName As String

        Public ReadOnly Property Display As String
            Get
                Return $"{AttributeName}:{AttributeValueName}"
            End Get
        End Property
    End Class

    Private Class MatrixItem

        Public Name As String

        ''' <summary>
        ''' Keyed by attribute number, so a matrix item holds at most one value per attribute, and a
        ''' later value for the same attribute replaces the earlier one.
        ''' </summary>
        Public AttributeValues As New Dictionary(Of Integer, AtrAndVal)

        ''' <summary>
        ''' Joins each value's "Attribute:Value" text with spaces in the dictionary's enumeration
        ''' order, so Colour:Red and Size:L give "Colour:Red Size:L".
        ''' </summary>
        Public Sub GenName()
            Dim ll As New List(Of String)

            For Each av In AttributeValues.Values
                ll.Add(av.Display)
            Next

            Name = String.Join(" ", ll)
        End Sub

        ''' <summary>
        ''' Uses only the value names, joined with hyphens, so the example above gives "Red-L".
        ''' GenDescriptionPart joins the same names with spaces instead ("Red L").
        ''' </summary>
        Public Function GenItemCodePart() As String
            Dim ll As New List(Of String)

            For Each av In AttributeValues.Values
                ll.Add(av.AttributeValueName)
            Next

            GenItemCodePart = String.Join("-", ll)
        End Function

        Public Function GenDescriptionPart() As String
            Dim ll As New List(Of String)

            For Each av In AttributeValues.Values
                ll.Add(av.AttributeValueName)
            Next

            GenDescriptionPart = String.Join(" ", ll)
        End Function

    End Class

    Public Function CreateMatrix(ddx As MelreDorContext, _StMaster As Stmaster) As Integer
        '' get our attribute values
        Dim attrs As New List(Of IEnumerable(Of AtrAndVal))
        Dim newcombinationcount As Integer = 0

        For Each attr In _StMaster.Attributes
            Dim vals As New List(Of AtrAndVal)

            For Each attrv In attr.ItemValues
                Dim av As Stock_Attribute_Value = attr.getValue(ddx, attrv)

                Dim aav As New AtrAndVal
                aav.AttributeNo = attr.stock_attribute_no
                aav.AttribueValueNo = av.stock_attribute_value_no
                aav.AttributeName = attr.name
                aav.AttributeValueName = av.atr_value

                vals.Add(aav)
            Next

            attrs.Add(vals.ToArray)
        Next

        Dim CartProd = AppCore.UtilClasses2.CartesianProduct(Of AtrAndVal)(attrs).ToList

        Dim comlist As New HashSet(Of String)

        For Each r In _StMaster.Combinations
            For Each a In r.Attributes
                comlist.Add($"{a.stock_attribute_no}:{a.stock_attribute_value_no}")
            Next
        Next

        For Each cp In CartProd
            Dim mi As New MatrixItem
            Dim allfound As Boolean
            Dim anyfound As Boolean

            For Each s In cp
                mi.AttributeValues(s.AttributeNo) = s
            Next

            mi.GenName()

            allfound = False

            ' A combination counts as existing when some Stock_Combination holds every
            ' attribute/value pair of cp, even if it has extra pairs. With no combinations at all,
            ' allfound stays False and every product is created.
            For Each r As Stock_Combination In _StMaster.Combinations
                allfound = True
                For Each s As AtrAndVal In cp
                    anyfound = False
                    For Each a As Stock_Combination_Attribute In r.Attributes
                        If (a.stock_attribute_no = s.AttributeNo AndAlso a.stock_attribute_value_no = s.AttribueValueNo) Then
                            anyfound = True
                        End If
                    Next
                    If anyfound = False Then
                        allfound = False
                    End If
                Next
                If allfound Then Exit For
            Next

            If allfound = False Then
                ' Each new item gets its own BeginSave/EndSave pair. On an exception
                ' RollbackTransaction is called and the error is rethrown, which ends the loop
                ' without returning the count.
                Try
                    ddx.BeginSave(False, False, Nothing, Nothing)

                    Dim Retry As Integer = 1
                    Dim Len As Integer = 4
                    Dim AllowedVowels As String = "AaEeIiOoUu"
                    Dim _itemCodePart As String = mi.GenItemCodePart

                    Dim tmpstcode As String = $"{_StMaster.stcode}-{_itemCodePart}"
                    ' The master code is trimmed to keep the code near 25 characters, but never to
                    ' fewer than 4 characters. For example, "ABCDEFGHIJ" plus "Red-Large-Cotton"
                    ' (16) is 27 characters, so the prefix becomes Max(25-17,4)=8 characters and
                    ' the result is "ABCDEFGH-Red-Large-Cotton" (25). A 22-character suffix keeps
                    ' 4 prefix characters and still gives 27.
                    If tmpstcode.Length > 25 Then
                        tmpstcode = $"{_StMaster.stcode.Substring(0, Math.Max(25 - (_itemCodePart.Length + 1), 4))}-{_itemCodePart}"
                    End If

                    Dim stcode As String = tmpstcode
                    ' On the first clash, vowels are stripped from the candidate and hyphens are
                    ' kept. Later clashes use RandomString with length 5, then 6 and so on,
                    ' upper-cased.
                    While Stmaster.findByStCode(ddx, stcode) IsNot Nothing
                        If Retry = 1 Then
                            stcode = New String(tmpstcode.Where(Function(ch) AllowedVowels.Contains(ch) = False).Select(Function(ch) ch).ToArray)
                        Else
                            Len += 1
                            stcode = AppCore.Utils.RandomString(Len).ToUpperInvariant
                        End If
                        Retry += 1
                    End While

                    Dim barcode As String = stcode
                    Len = 4

                    ' A barcode over 16 characters is rebuilt from the candidate code with vowels
                    ' and hyphens removed, upper-cased. Clashes then fall back to RandomString,
                    ' starting at length 5.
                    If barcode.Length > 16 Then
                        barcode = New String(tmpstcode.Where(Function(ch) "AaEeIiOoUu-".Contains(ch) = False).Select(Function(ch) ch).ToArray).ToUpperInvariant
                    End If

                    While Stmaster.findByBarcode(ddx, barcode) IsNot Nothing
                        Len += 1
                        barcode = AppCore.Utils.RandomString(Len).ToUpperInvariant
                    End While

                    Dim ncstmaster As New Stmaster
                    ncstmaster.Init(ddx)
                    ncstmaster.stcode = stcode
                    ncstmaster.barcode = barcode
                    ncstmaster.description1 = $"{_StMaster.description1} {mi.GenDescriptionPart}"

                    StMasterStatic.TransferBasedOn(ddx, ncstmaster, _StMaster)

                    Dim ncombo = _StMaster.Combinations.Add(ncstmaster)

                    For Each av In cp
                        ncombo.Attributes.Add(av.AttributeNo, av.AttribueValueNo)
                    Next

                    _StMaster.Combinations.Save(ddx)

                    ddx.EndSave(False)

                    newcombinationcount += 1

                Catch ex As Exception
                    ddx.RollbackTransaction()

                    Throw ex
                End Try
            End If

        Next

        Return newcombinationcount
    End Function

End Class
End Namespace
