' Holds stock lookup values as change-tracked properties, each backed by a field named with a
' leading underscore and marked DataMember for serialization. Every setter follows the same two
' steps. First it decides whether the incoming value differs from the stored one, using a
' comparison that suits its type: Decimal.Compare, Boolean inequality, ordinal String.Equals, or
' Nullable equality with a separate Nothing check. Then, only on a difference, it stores the value
' and calls the inherited PropertyHasChanged with the property's name. Getters return the stored
' field as is, and no setter checks ranges, formats or links between properties.
Imports melredor.Components
Imports melredor.Components.ModelReflection
Imports FirebirdSql.Data.FirebirdClient
Imports melredor.Components.DataAnnotations
Imports System.Runtime.Serialization

Namespace Queries

    Partial Public Class stock_lookup_extended
        Inherits DDBaseGeneric(Of stock_lookup_extended)

#Region " Properties and Methods "


        ''' <summary>
        ''' DataMember has no Name argument, so the serialized member name is the property name
        ''' itself. Renaming the property changes the name in serialized data, and data written
        ''' under the old name no longer maps to it.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property last_purchase_cost() As Decimal
            Get
                ' Reading the property never calls PropertyHasChanged. Only the setter path does,
                ' so code that merely displays or serializes this value leaves the change state as
                ' it was.
                Return Me._last_purchase_cost
            End Get
            Set(value As Decimal)
                ' The flag starts False and is set only by a real difference. On an unchanged
                ' value, both the field write and the notification are skipped.
                Dim propertyChanged As Boolean = False
                ' Decimal.Compare compares by value and ignores scale, so 10.5 and 10.50 count as
                ' equal. Setting 10.50 over a stored 10.5 raises no change and keeps 10.5 in the
                ' field, so formatting still shows one decimal place. Only a numeric difference,
                ' such as 10.5 to 10.51, is reported.
                If Decimal.Compare(Me._last_purchase_cost, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    ' The field is assigned before PropertyHasChanged is called. Anything that
                    ' call triggers and that reads this property therefore gets the new value, not
                    ' the old one. Keep this order in every setter.
                    Me._last_purchase_cost = value
                    ' The name is passed as a plain string literal, so renaming the property does
                    ' not update it. The literal must stay equal to the property name, or the
                    ' reported change names a member that does not exist.
                    MyBase.PropertyHasChanged("last_purchase_cost")
                End If
            End Set
        End Property



        ''' <summary>
        ''' The Nullable Integer makes Nothing a real state, distinct from 0. Callers must check
        ''' HasValue before reading Value, which throws InvalidOperationException when the property
        ''' holds Nothing.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property main_unitno() As System.Nullable(Of Integer)
            Get
                Return Me._main_unitno
            End Get
            Set(value As System.Nullable(Of Integer))
                Dim propertyChanged As Boolean = False
                ' Nothing over Nothing raises no change, but any value over Nothing does,
                ' including 0. A stored 5 replaced by 5 is unchanged, since Nullable.Equals
                ' compares the wrapped values. Replacing 5 with Nothing is reported through the
                ' outer branch.
                If (Not value.HasValue) Then
                    If (Me._main_unitno.HasValue) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._main_unitno)) Then
                    ' Trace: with 3 stored, setting 4 makes Equals False and sets the flag.
                    ' Setting 3 again makes Equals True, so the field write and the
                    ' PropertyHasChanged call are both skipped.
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._main_unitno = value
                    MyBase.PropertyHasChanged("main_unitno")
                End If
            End Set
        End Property



        ''' <summary>
        ''' The property is Overridable, so a subclass can replace it. An override that does not
        ''' call this setter through MyBase skips both the field write and the PropertyHasChanged
        ''' call for this flag.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property serviceitem() As Boolean
            Get
                Return Me._serviceitem
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                ' Booleans have only two states, so any assignment of the opposite value raises a
                ' change, and any repeat of the current value raises nothing.
                If Me._serviceitem <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._serviceitem = value
                    MyBase.PropertyHasChanged("serviceitem")
                End If
            End Set
        End Property



        ''' <summary>
        ''' No trimming or case folding happens before the value is stored, so the getter later
        ''' returns exactly the string that was passed in, spaces included.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property buyunit_name() As String
            Get
                Return Me._buyunit_name
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                ' Strings are compared with String.Equals, which is ordinal and case-sensitive.
                ' "Box" over "box" raises a change, and so does a trailing space. Nothing and ""
                ' are different values here: going from Nothing to "" raises a change, and so does
                ' going back. Setting Nothing when the field is already Nothing raises nothing.
                If (value Is Nothing) Then
                    If (Not Me._buyunit_name Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._buyunit_name)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._buyunit_name = value
                    MyBase.PropertyHasChanged("buyunit_name")
                End If
            End Set
        End Property



        ''' <summary>
        ''' Decimal is a value type and cannot hold Nothing. Assigning Nothing in Visual Basic
        ''' converts to 0, which compares equal to a stored 0 and raises no change.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property buyunit_qty() As Decimal
            Get
                Return Me._buyunit_qty
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._buyunit_qty, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._buyunit_qty = value
                    MyBase.PropertyHasChanged("buyunit_qty")
                End If
            End Set
        End Property



        ''' <summary>
        ''' This setter works like main_unitno. Trace for Nothing over a stored 7: the outer test
        ''' sees no value, the inner test sees that the field has one, and the flag is set, so 7 is
        ''' cleared and reported.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property buying_unitno() As System.Nullable(Of Integer)
            Get
                Return Me._buying_unitno
            End Get
            Set(value As System.Nullable(Of Integer))
                Dim propertyChanged As Boolean = False
                If (Not value.HasValue) Then
                    If (Me._buying_unitno.HasValue) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._buying_unitno)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._buying_unitno = value
                    MyBase.PropertyHasChanged("buying_unitno")
                End If
            End Set
        End Property



        ''' <summary>
        ''' Setting True twice in a row calls PropertyHasChanged once, on the first call, because
        ''' the second assignment finds the field already True.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property nsiitem() As Boolean
            Get
                Return Me._nsiitem
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._nsiitem <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._nsiitem = value
                    MyBase.PropertyHasChanged("nsiitem")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This setter only stores the flag. Flipping it does not read, recompute or report any of
        ''' the pr1 to pr10 price properties.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property use_group_pricing() As Boolean
            Get
                Return Me._use_group_pricing
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._use_group_pricing <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._use_group_pricing = value
                    MyBase.PropertyHasChanged("use_group_pricing")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Any string is accepted here. The setter does not limit the value to a fixed set of
        ''' codes, so whatever text arrives is stored and reported like any other change.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property su_inc_or_exc() As String
            Get
                Return Me._su_inc_or_exc
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                If (value Is Nothing) Then
                    If (Not Me._su_inc_or_exc Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._su_inc_or_exc)) Then
                    ' The Nothing check runs first, so Equals is only ever called on a non-null
                    ' value. Calling it on the field instead would throw NullReferenceException
                    ' whenever the field still held Nothing.
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._su_inc_or_exc = value
                    MyBase.PropertyHasChanged("su_inc_or_exc")
                End If
            End Set
        End Property



        ''' <summary>
        ''' Because the comparison is ordinal, two strings that look the same but use different code
        ''' points count as different and raise a change. A precomposed accented letter and a letter
        ''' followed by a combining accent are one such pair.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property su_fixedormarkup() As String
            Get
                Return Me._su_fixedormarkup
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                If (value Is Nothing) Then
                    If (Not Me._su_fixedormarkup Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._su_fixedormarkup)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._su_fixedormarkup = value
                    MyBase.PropertyHasChanged("su_fixedormarkup")
                End If
            End Set
        End Property



        ''' <summary>
        ''' Decimal.Compare returns a negative number, zero or a positive number. Only zero means
        ''' equal, so the &lt;&gt; 0 test catches a move in either direction. With 12 stored, 11
        ''' compares positive and 13 compares negative, and both count as a change.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property su_markup10() As Decimal
            Get
                Return Me._su_markup10
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._su_markup10, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._su_markup10 = value
                    MyBase.PropertyHasChanged("su_markup10")
                End If
            End Set
        End Property



        ''' <summary>
        ''' Unlike the other nullable number properties, this one is Nullable(Of Int64). An Integer
        ''' assigned to it widens implicitly, and Equals still compares by value, so setting 5 over
        ''' a stored 5 raises nothing.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property su_margin10() As System.Nullable(Of Int64)
            Get
                Return Me._su_margin10
            End Get
            Set(value As System.Nullable(Of Int64))
                Dim propertyChanged As Boolean = False
                If (Not value.HasValue) Then
                    If (Me._su_margin10.HasValue) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._su_margin10)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._su_margin10 = value
                    MyBase.PropertyHasChanged("su_margin10")
                End If
            End Set
        End Property



        ''' <summary>
        ''' pr1_exc through pr10_exc form a series of ten Decimal properties with identical setters.
        ''' Each passes only its own name to PropertyHasChanged, so changing one never reports any
        ''' of the others.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property pr1_exc() As Decimal
            Get
                ' The value comes back exactly as stored, with no rounding. A stored 1.005 keeps
                ' all three decimal places in the getter.
                Return Me._pr1_exc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._pr1_exc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr1_exc = value
                    MyBase.PropertyHasChanged("pr1_exc")
                End If
            End Set
        End Property



        <DataMember()> _
        Public Overridable Property pr2_exc() As Decimal
            Get
                Return Me._pr2_exc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' The comparison is against the current field, not against a snapshot of an
                ' original value. Setting 5, then 6, then 5 again calls PropertyHasChanged twice
                ' even though the value ends where it started.
                If Decimal.Compare(Me._pr2_exc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr2_exc = value
                    MyBase.PropertyHasChanged("pr2_exc")
                End If
            End Set
        End Property



        <DataMember()> _
        Public Overridable Property pr3_exc() As Decimal
            Get
                Return Me._pr3_exc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' No arithmetic happens here, so even Decimal.MaxValue is stored and compared
                ' without overflow.
                If Decimal.Compare(Me._pr3_exc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr3_exc = value
                    MyBase.PropertyHasChanged("pr3_exc")
                End If
            End Set
        End Property



        <DataMember()> _
        Public Overridable Property pr4_exc() As Decimal
            Get
                Return Me._pr4_exc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' Negative values pass straight through. Setting -2 over a stored 0 gives a
                ' non-zero Compare result and is reported as a change like any other.
                If Decimal.Compare(Me._pr4_exc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr4_exc = value
                    MyBase.PropertyHasChanged("pr4_exc")
                End If
            End Set
        End Property



        <DataMember()> _
        Public Overridable Property pr5_exc() As Decimal
            Get
                Return Me._pr5_exc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' Three assignments of 1, 2 and 2 in a row call PropertyHasChanged twice: once for
                ' 1 if 0 was stored, and once for 2. The repeated 2 is dropped.
                If Decimal.Compare(Me._pr5_exc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr5_exc = value
                    MyBase.PropertyHasChanged("pr5_exc")
                End If
            End Set
        End Property



        <DataMember()> _
        Public Overridable Property pr6_exc() As Decimal
            Get
                Return Me._pr6_exc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' The literal "pr6_exc" is the only thing that tells PropertyHasChanged which
                ' member changed. Copying this setter without updating the literal would report
                ' the change under another property's name.
                If Decimal.Compare(Me._pr6_exc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr6_exc = value
                    MyBase.PropertyHasChanged("pr6_exc")
                End If
            End Set
        End Property



        <DataMember()> _
        Public Overridable Property pr7_exc() As Decimal
            Get
                Return Me._pr7_exc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' Writing pr7_exc leaves pr7_inc untouched. The setter derives nothing across the
                ' _exc and _inc pair.
                If Decimal.Compare(Me._pr7_exc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr7_exc = value
                    MyBase.PropertyHasChanged("pr7_exc")
                End If
            End Set
        End Property



        <DataMember()> _
        Public Overridable Property pr8_exc() As Decimal
            Get
                Return Me._pr8_exc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' Zero is an ordinary value here. With 0 stored, setting 0 is no change, while
                ' setting 0.01 is reported.
                If Decimal.Compare(Me._pr8_exc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr8_exc = value
                    MyBase.PropertyHasChanged("pr8_exc")
                End If
            End Set
        End Property



        <DataMember()> _
        Public Overridable Property pr9_exc() As Decimal
            Get
                Return Me._pr9_exc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' Decimal.Compare ignores trailing zeros but not sign or magnitude. A stored 0.1
                ' replaced by 0.10 raises nothing, while 0.1 replaced by 0.11 raises a change.
                If Decimal.Compare(Me._pr9_exc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr9_exc = value
                    MyBase.PropertyHasChanged("pr9_exc")
                End If
            End Set
        End Property



        <DataMember()> _
        Public Overridable Property pr10_exc() As Decimal
            Get
                Return Me._pr10_exc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' pr10_exc is the last of the _exc series. Code that walks the series by building
                ' names from pr1 to pr10 depends on every member from 1 to 10 existing with this
                ' naming.
                If Decimal.Compare(Me._pr10_exc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr10_exc = value
                    MyBase.PropertyHasChanged("pr10_exc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The _inc series matches the _exc series one to one by number, but the setters keep each
        ''' property independent. Assigning pr1_inc never recomputes or reports pr1_exc, so the two
        ''' can disagree if only one is set.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property pr1_inc() As Decimal
            Get
                Return Me._pr1_inc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._pr1_inc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr1_inc = value
                    MyBase.PropertyHasChanged("pr1_inc")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property pr2_inc() As Decimal
            Get
                Return Me._pr2_inc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' The property is Overridable, so a subclass may change how pr2_inc is compared.
                ' The base behaviour shown here reports only differences in numeric value.
                If Decimal.Compare(Me._pr2_inc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr2_inc = value
                    MyBase.PropertyHasChanged("pr2_inc")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property pr3_inc() As Decimal
            Get
                Return Me._pr3_inc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' Trace: with 100 stored, setting 100.00 gives Compare 0 and changes nothing.
                ' Setting 99.99 gives a positive result, so the field becomes 99.99 and "pr3_inc"
                ' is reported.
                If Decimal.Compare(Me._pr3_inc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr3_inc = value
                    MyBase.PropertyHasChanged("pr3_inc")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property pr4_inc() As Decimal
            Get
                Return Me._pr4_inc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' The field is written before PropertyHasChanged runs, so anything that reacts to
                ' the change and reads pr4_inc sees the value just set.
                If Decimal.Compare(Me._pr4_inc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr4_inc = value
                    MyBase.PropertyHasChanged("pr4_inc")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property pr5_inc() As Decimal
            Get
                Return Me._pr5_inc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' Reading pr5_inc has no side effects. Only the set path touches the change state.
                If Decimal.Compare(Me._pr5_inc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr5_inc = value
                    MyBase.PropertyHasChanged("pr5_inc")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property pr6_inc() As Decimal
            Get
                Return Me._pr6_inc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' No range check applies here. A negative or very large value is stored exactly as
                ' it arrives.
                If Decimal.Compare(Me._pr6_inc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr6_inc = value
                    MyBase.PropertyHasChanged("pr6_inc")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property pr7_inc() As Decimal
            Get
                Return Me._pr7_inc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' Each set compares only with the value stored just before. Setting 7 over 7 is
                ' dropped even if the value was different at some earlier point.
                If Decimal.Compare(Me._pr7_inc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr7_inc = value
                    MyBase.PropertyHasChanged("pr7_inc")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property pr8_inc() As Decimal
            Get
                Return Me._pr8_inc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' A serializer that fills the object through this property goes through the
                ' setter, so a non-matching incoming value calls PropertyHasChanged while the
                ' object is being filled.
                If Decimal.Compare(Me._pr8_inc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr8_inc = value
                    MyBase.PropertyHasChanged("pr8_inc")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property pr9_inc() As Decimal
            Get
                Return Me._pr9_inc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' The pattern is the same as pr1_inc, and the reported name "pr9_inc" must keep
                ' matching the property name letter for letter.
                If Decimal.Compare(Me._pr9_inc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr9_inc = value
                    MyBase.PropertyHasChanged("pr9_inc")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property pr10_inc() As Decimal
            Get
                Return Me._pr10_inc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                ' pr10_inc closes the _inc series, matching pr10_exc. Both series end at 10 with
                ' no eleventh member.
                If Decimal.Compare(Me._pr10_inc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._pr10_inc = value
                    MyBase.PropertyHasChanged("pr10_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The flag is stored alone. Turning it off does not clear or adjust any price, special or
        ''' stock property.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property visible_sales() As Boolean
            Get
                Return Me._visible_sales
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._visible_sales <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._visible_sales = value
                    MyBase.PropertyHasChanged("visible_sales")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property special_begin() As System.Nullable(Of DateTime)
            Get
                Return Me._special_begin
            End Get
            Set(value As System.Nullable(Of DateTime))
                Dim propertyChanged As Boolean = False
                ' Nullable DateTime equality compares ticks only and ignores DateTimeKind. A Local
                ' and a Utc value with the same ticks count as unchanged, and the stored Kind
                ' stays as it was. A difference of one tick, well under a millisecond, does count
                ' as a change.
                If (Not value.HasValue) Then
                    If (Me._special_begin.HasValue) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._special_begin)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._special_begin = value
                    MyBase.PropertyHasChanged("special_begin")
                End If
            End Set
        End Property

        ''' <summary>
        ''' No check ties special_end to special_begin. An end earlier than the begin is stored
        ''' without complaint, and each date is reported under its own name.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property special_end() As System.Nullable(Of DateTime)
            Get
                Return Me._special_end
            End Get
            Set(value As System.Nullable(Of DateTime))
                Dim propertyChanged As Boolean = False
                If (Not value.HasValue) Then
                    If (Me._special_end.HasValue) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._special_end)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._special_end = value
                    MyBase.PropertyHasChanged("special_end")
                End If
            End Set
        End Property

        ''' <summary>
        ''' special_exc and special_inc are independent Decimal properties, and setting one leaves
        ''' the other as it was. Both use the same value-only comparison as the price series.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property special_exc() As Decimal
            Get
                Return Me._special_exc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._special_exc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._special_exc = value
                    MyBase.PropertyHasChanged("special_exc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A special amount of 0 counts as a value like any other. Setting 0 over a stored 0 raises
        ''' nothing, while setting 0 over 4.50 is reported.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property special_inc() As Decimal
            Get
                Return Me._special_inc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._special_inc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._special_inc = value
                    MyBase.PropertyHasChanged("special_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The flag is not linked to any stock quantity here. The setter only stores it and reports
        ''' a change when it flips.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property special_while_stocklasts() As Boolean
            Get
                Return Me._special_while_stocklasts
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._special_while_stocklasts <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._special_while_stocklasts = value
                    MyBase.PropertyHasChanged("special_while_stocklasts")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nothing and "" are separate states for this string. Clearing the text by setting "" over
        ''' Nothing is reported as a change, and so is setting Nothing back.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property special_restriction() As String
            Get
                Return Me._special_restriction
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                If (value Is Nothing) Then
                    If (Not Me._special_restriction Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._special_restriction)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._special_restriction = value
                    MyBase.PropertyHasChanged("special_restriction")
                End If
            End Set
        End Property

        ''' <summary>
        ''' special_active is stored apart from the special dates. The setter does not compare
        ''' special_begin or special_end with the current time, so the flag and the dates can
        ''' disagree.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property special_active() As Boolean
            Get
                Return Me._special_active
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._special_active <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._special_active = value
                    MyBase.PropertyHasChanged("special_active")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The special_l2 dates behave like special_begin and special_end. Nothing and a date are
        ''' different states, and each property reports only its own name.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property special_l2_begin() As System.Nullable(Of DateTime)
            Get
                Return Me._special_l2_begin
            End Get
            Set(value As System.Nullable(Of DateTime))
                Dim propertyChanged As Boolean = False
                If (Not value.HasValue) Then
                    If (Me._special_l2_begin.HasValue) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._special_l2_begin)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._special_l2_begin = value
                    MyBase.PropertyHasChanged("special_l2_begin")
                End If
            End Set
        End Property

        ''' <summary>
        ''' No ordering rule links special_l2_end to special_l2_begin, or to the first-level special
        ''' dates. Any pair of values is accepted.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property special_l2_end() As System.Nullable(Of DateTime)
            Get
                Return Me._special_l2_end
            End Get
            Set(value As System.Nullable(Of DateTime))
                Dim propertyChanged As Boolean = False
                If (Not value.HasValue) Then
                    If (Me._special_l2_end.HasValue) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._special_l2_end)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._special_l2_end = value
                    MyBase.PropertyHasChanged("special_l2_end")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The percentage is not limited to 0 to 100. Values such as 150 or -5 are stored and
        ''' reported exactly as given.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property special_l2_discount_perc() As Decimal
            Get
                Return Me._special_l2_discount_perc
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._special_l2_discount_perc, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._special_l2_discount_perc = value
                    MyBase.PropertyHasChanged("special_l2_discount_perc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This setter does not update is_longdescription_empty or any other property. Only
        ''' "description2" is reported.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property description2() As String
            Get
                Return Me._description2
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                If (value Is Nothing) Then
                    If (Not Me._description2 Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._description2)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._description2 = value
                    MyBase.PropertyHasChanged("description2")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The flag is set on its own. Changing description2 does not recompute it, so the two stay
        ''' in step only if callers set both.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property is_longdescription_empty() As Boolean
            Get
                Return Me._is_longdescription_empty
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._is_longdescription_empty <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._is_longdescription_empty = value
                    MyBase.PropertyHasChanged("is_longdescription_empty")
                End If
            End Set
        End Property


        ''' <summary>
        ''' The mass is a plain Decimal with no unit conversion or range check. A value of 0 is
        ''' stored like any other value.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property mass_kg() As Decimal
            Get
                Return Me._mass_kg
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._mass_kg, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._mass_kg = value
                    MyBase.PropertyHasChanged("mass_kg")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The trailing underscore is part of the name used in both the property and the reported
        ''' change. Anything matching change names must use "width_", not "width". The same holds
        ''' for length_ and height_.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property width_() As Decimal
            Get
                Return Me._width_
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._width_, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._width_ = value
                    MyBase.PropertyHasChanged("width_")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like width_, the reported name keeps its trailing underscore. A listener that matches on
        ''' "length" without the underscore would never see this change.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property length_() As Decimal
            Get
                Return Me._length_
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._length_, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._length_ = value
                    MyBase.PropertyHasChanged("length_")
                End If
            End Set
        End Property

        ''' <summary>
        ''' height_, width_ and length_ are independent. Setting one does not touch or report the
        ''' other two.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property height_() As Decimal
            Get
                Return Me._height_
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._height_, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._height_ = value
                    MyBase.PropertyHasChanged("height_")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Turning this flag off does not clear any other property. The setter only stores the
        ''' Boolean and reports the flip.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property serialnumbertracking() As Boolean
            Get
                Return Me._serialnumbertracking
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._serialnumbertracking <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._serialnumbertracking = value
                    MyBase.PropertyHasChanged("serialnumbertracking")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Assigning the current value again, for example True over True, is ignored, so repeated
        ''' form or sync writes do not produce extra PropertyHasChanged calls.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property is_web_featured() As Boolean
            Get
                Return Me._is_web_featured
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._is_web_featured <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._is_web_featured = value
                    MyBase.PropertyHasChanged("is_web_featured")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The ratio is stored as given. The setter performs no division or recalculation from
        ''' stock or sales properties, so its value is whatever the caller last supplied.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property turnover_ratio() As Decimal
            Get
                Return Me._turnover_ratio
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._turnover_ratio, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._turnover_ratio = value
                    MyBase.PropertyHasChanged("turnover_ratio")
                End If
            End Set
        End Property

        ''' <summary>
        ''' averagesales is not derived here from any other property. A caller that changes sales
        ''' figures elsewhere must set this value itself for it to change.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property averagesales() As Decimal
            Get
                Return Me._averagesales
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._averagesales, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._averagesales = value
                    MyBase.PropertyHasChanged("averagesales")
                End If
            End Set
        End Property

        ''' <summary>
        ''' customlist1_description to customlist4_description share the ordinal string comparison.
        ''' Each reports its own name, so editing one list description never reports the others.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property customlist1_description() As String
            Get
                Return Me._customlist1_description
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                If (value Is Nothing) Then
                    If (Not Me._customlist1_description Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._customlist1_description)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._customlist1_description = value
                    MyBase.PropertyHasChanged("customlist1_description")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Overridable Property customlist2_description() As String
            Get
                Return Me._customlist2_description
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                If (value Is Nothing) Then
                    If (Not Me._customlist2_description Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._customlist2_description)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._customlist2_description = value
                    MyBase.PropertyHasChanged("customlist2_description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' An empty string stored here is a value, not an absence. A later Nothing replaces it and
        ''' is reported.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property customlist3_description() As String
            Get
                Return Me._customlist3_description
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                If (value Is Nothing) Then
                    If (Not Me._customlist3_description Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._customlist3_description)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._customlist3_description = value
                    MyBase.PropertyHasChanged("customlist3_description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Whitespace counts in the comparison. "X" over "X " with a trailing space is treated as a
        ''' different value.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property customlist4_description() As String
            Get
                Return Me._customlist4_description
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                If (value Is Nothing) Then
                    If (Not Me._customlist4_description Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._customlist4_description)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._customlist4_description = value
                    MyBase.PropertyHasChanged("customlist4_description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The group number can be Nothing, which is kept apart from 0. Setting 0 over Nothing is a
        ''' change, and setting Nothing over 0 is a change as well.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property stockgroupno() As System.Nullable(Of Integer)
            Get
                Return Me._stockgroupno
            End Get
            Set(value As System.Nullable(Of Integer))
                Dim propertyChanged As Boolean = False
                If (Not value.HasValue) Then
                    If (Me._stockgroupno.HasValue) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._stockgroupno)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._stockgroupno = value
                    MyBase.PropertyHasChanged("stockgroupno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The status text is stored verbatim. No lookup or validation against a list of statuses
        ''' happens in this setter.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property statusname() As String
            Get
                Return Me._statusname
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                If (value Is Nothing) Then
                    If (Not Me._statusname Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._statusname)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._statusname = value
                    MyBase.PropertyHasChanged("statusname")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The flag is independent of is_web_featured and is_webcombo. Each Boolean reports only
        ''' its own change.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property webshop_virtualitem() As Boolean
            Get
                Return Me._webshop_virtualitem
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._webshop_virtualitem <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._webshop_virtualitem = value
                    MyBase.PropertyHasChanged("webshop_virtualitem")
                End If
            End Set
        End Property

        ''' <summary>
        ''' masteritemcode is not kept in step with masteritemstockno. Each is compared and reported
        ''' on its own, so one can change while the other keeps an older value.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property masteritemcode() As String
            Get
                Return Me._masteritemcode
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                If (value Is Nothing) Then
                    If (Not Me._masteritemcode Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._masteritemcode)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._masteritemcode = value
                    MyBase.PropertyHasChanged("masteritemcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nothing stays distinct from every number. Setting 0 over Nothing counts as a change,
        ''' because the boxed empty field does not equal a Nullable holding 0.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property masteritemstockno() As System.Nullable(Of Integer)
            Get
                Return Me._masteritemstockno
            End Get
            Set(value As System.Nullable(Of Integer))
                Dim propertyChanged As Boolean = False
                If (Not value.HasValue) Then
                    If (Me._masteritemstockno.HasValue) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._masteritemstockno)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._masteritemstockno = value
                    MyBase.PropertyHasChanged("masteritemstockno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Setting the flag to its current value is a no-op. Only a real flip writes the field and
        ''' calls PropertyHasChanged.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property is_webcombo() As Boolean
            Get
                Return Me._is_webcombo
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._is_webcombo <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._is_webcombo = value
                    MyBase.PropertyHasChanged("is_webcombo")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the Boolean only. It does not touch stock, price or cost properties
        ''' when the flag changes.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property is_consignment() As Boolean
            Get
                Return Me._is_consignment
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._is_consignment <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._is_consignment = value
                    MyBase.PropertyHasChanged("is_consignment")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Nothing here sets date_added automatically. The date stays as whatever a caller or
        ''' serializer assigned last, and Nothing remains allowed.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property date_added() As System.Nullable(Of DateTime)
            Get
                Return Me._date_added
            End Get
            Set(value As System.Nullable(Of DateTime))
                Dim propertyChanged As Boolean = False
                If (Not value.HasValue) Then
                    If (Me._date_added.HasValue) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._date_added)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._date_added = value
                    MyBase.PropertyHasChanged("date_added")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like the other flags, a repeat of the current value raises nothing. Only True to False
        ''' or False to True reaches PropertyHasChanged.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property is_quicksale() As Boolean
            Get
                Return Me._is_quicksale
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._is_quicksale <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._is_quicksale = value
                    MyBase.PropertyHasChanged("is_quicksale")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Marking an item discontinued does not change is_on_sale, visible_sales or any quantity.
        ''' Each flag is stored on its own.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property is_discontinued() As Boolean
            Get
                Return Me._is_discontinued
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._is_discontinued <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._is_discontinued = value
                    MyBase.PropertyHasChanged("is_discontinued")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The model text is compared with case and whitespace intact. "X1" and "x1" are different
        ''' values and raise a change.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property model() As String
            Get
                Return Me._model
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                If (value Is Nothing) Then
                    If (Not Me._model Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._model)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._model = value
                    MyBase.PropertyHasChanged("model")
                End If
            End Set
        End Property


        ''' <summary>
        ''' The value is not checked against reorderlevel or reorderqtymanual. Any Decimal,
        ''' including a negative one, is stored.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property minorder() As Decimal
            Get
                Return Me._minorder
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._minorder, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._minorder = value
                    MyBase.PropertyHasChanged("minorder")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Trace: with 10 stored, setting 10.000 gives Compare 0 and raises nothing. Setting 9
        ''' gives a positive result, so "reorderlevel" is reported.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property reorderlevel() As Decimal
            Get
                Return Me._reorderlevel
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._reorderlevel, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._reorderlevel = value
                    MyBase.PropertyHasChanged("reorderlevel")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This value is only stored. Nothing in the setter recomputes it from minorder,
        ''' reorderlevel or stock_shortage.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property reorderqtymanual() As Decimal
            Get
                Return Me._reorderqtymanual
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._reorderqtymanual, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._reorderqtymanual = value
                    MyBase.PropertyHasChanged("reorderqtymanual")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The flag is separate from the special_ properties. Setting it does not start, stop or
        ''' check any special period.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property is_on_sale() As Boolean
            Get
                Return Me._is_on_sale
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._is_on_sale <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._is_on_sale = value
                    MyBase.PropertyHasChanged("is_on_sale")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The shortage is stored as supplied and may be 0 or negative. It is not derived here from
        ''' confirmed_demand or stock_unreserved.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property stock_shortage() As Decimal
            Get
                Return Me._stock_shortage
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._stock_shortage, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._stock_shortage = value
                    MyBase.PropertyHasChanged("stock_shortage")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Each property in the stock quantity group reports only its own name. Setting
        ''' confirmed_demand does not report stock_shortage, even if a caller treats the two as
        ''' related.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property confirmed_demand() As Decimal
            Get
                Return Me._confirmed_demand
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._confirmed_demand, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._confirmed_demand = value
                    MyBase.PropertyHasChanged("confirmed_demand")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nothing, "" and any text are three distinct states here. Moving between any two of them
        ''' is reported.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property stock_condition() As String
            Get
                Return Me._stock_condition
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                If (value Is Nothing) Then
                    If (Not Me._stock_condition Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._stock_condition)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._stock_condition = value
                    MyBase.PropertyHasChanged("stock_condition")
                End If
            End Set
        End Property


        ''' <summary>
        ''' The flag is independent of recipeitem. Both can be True at once, because no setter here
        ''' clears the other.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property bom() As Boolean
            Get
                Return Me._bom
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._bom <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._bom = value
                    MyBase.PropertyHasChanged("bom")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The Boolean is stored only on a flip. Setting False over False leaves the field and the
        ''' change state untouched.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property recipeitem() As Boolean
            Get
                Return Me._recipeitem
            End Get
            Set(value As Boolean)
                Dim propertyChanged As Boolean = False
                If Me._recipeitem <> value Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._recipeitem = value
                    MyBase.PropertyHasChanged("recipeitem")
                End If
            End Set
        End Property

        ''' <summary>
        ''' No fixed set of values is enforced. Any string, including one that differs only in
        ''' letter case, is stored and reported.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property web_backordertype() As String
            Get
                Return Me._web_backordertype
            End Get
            Set(value As String)
                Dim propertyChanged As Boolean = False
                If (value Is Nothing) Then
                    If (Not Me._web_backordertype Is Nothing) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._web_backordertype)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._web_backordertype = value
                    MyBase.PropertyHasChanged("web_backordertype")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The quantity is a plain Decimal with no link to stock_shortage or confirmed_demand
        ''' inside this setter, so it changes only when assigned directly.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property stock_unreserved() As Decimal
            Get
                Return Me._stock_unreserved
            End Get
            Set(value As Decimal)
                Dim propertyChanged As Boolean = False
                If Decimal.Compare(Me._stock_unreserved, value) <> 0 Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._stock_unreserved = value
                    MyBase.PropertyHasChanged("stock_unreserved")
                End If
            End Set
        End Property


        ''' <summary>
        ''' editdate is a tracked property like the rest. Assigning other properties does not touch
        ''' it, so it changes only when a caller sets it directly.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property editdate() As System.Nullable(Of DateTime)
            Get
                Return Me._editdate
            End Get
            Set(value As System.Nullable(Of DateTime))
                Dim propertyChanged As Boolean = False
                If (Not value.HasValue) Then
                    If (Me._editdate.HasValue) Then
                        propertyChanged = True
                    End If
                ElseIf (Not value.Equals(Me._editdate)) Then
                    propertyChanged = True
                End If

                If (propertyChanged) Then
                    Me._editdate = value
                    MyBase.PropertyHasChanged("editdate")
                End If
            End Set
        End Property

#End Region

    End Class

End Namespace
