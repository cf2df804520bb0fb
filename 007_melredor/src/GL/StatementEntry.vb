' Holds one row of a statement tree: amounts, start and end dates, and captions, all keyed by
' column index, plus the row's child rows. Amount_1 to Amount_12 read and write dictionary keys 0
' to 11, and Header_1 to Header_12 hold the matching column titles. The heading methods fill those
' headers, and Captions, from EndDates or from a given date, so EndDates must be filled before any
' method except the month-year one is called. The percentage and change members compare a column
' with column 0 or with the next column. The shared helpers prune all-zero branches and flatten
' the tree depth-first.
Imports AppCore

Namespace GL
Public Class StatementEntry

    ''' <summary>
    ''' Entry ID, corresponds to the account number
    ''' </summary>
    Public Property ID As Integer

    ''' <summary>
    ''' ID to parent entry, corresponds to the parent account number
    ''' </summary>
    Public Property ParentID As Integer?

    ''' <summary>
    ''' Entry name
    ''' </summary>
    Public Property Name As String

    ''' <summary>
    ''' Fullname indicates all names in parents
    ''' </summary>
    Public Property FullName As String

    ''' <summary>
    ''' Amount 1, corresponds to the pivot, used for calculating the percentage steps
    ''' </summary>
    Public Property Amount_1 As Decimal
        Get
            ' A missing key reads as Nothing, which for Decimal is 0, so reading never adds a key;
            ' the setter adds or overwrites key 0.
            If Amounts.ContainsKey(0) Then Return Amounts(0)
            Return Nothing
        End Get
        Set(value As Decimal)
            Amounts(0) = value
        End Set
    End Property

    ''' <summary>
    ''' Amount_2 to Amount_12 follow the same pattern, with Amount_N mapped to dictionary key N-1.
    ''' </summary>
    Public Property Amount_2 As Decimal
        Get
            If Amounts.ContainsKey(1) Then Return Amounts(1)
            Return Nothing
        End Get
        Set(value As Decimal)
            Amounts(1) = value
        End Set
    End Property

    Public Property Amount_3 As Decimal
        Get
            If Amounts.ContainsKey(2) Then Return Amounts(2)
            Return Nothing
        End Get
        Set(value As Decimal)
            Amounts(2) = value
        End Set
    End Property

    Public Property Amount_4 As Decimal
        Get
            If Amounts.ContainsKey(3) Then Return Amounts(3)
            Return Nothing
        End Get
        Set(value As Decimal)
            Amounts(3) = value
        End Set
    End Property

    Public Property Amount_5 As Decimal
        Get
            If Amounts.ContainsKey(4) Then Return Amounts(4)
            Return Nothing
        End Get
        Set(value As Decimal)
            Amounts(4) = value
        End Set
    End Property

    Public Property Amount_6 As Decimal
        Get
            If Amounts.ContainsKey(5) Then Return Amounts(5)
            Return Nothing
        End Get
        Set(value As Decimal)
            Amounts(5) = value
        End Set
    End Property

    Public Property Amount_7 As Decimal
        Get
            If Amounts.ContainsKey(6) Then Return Amounts(6)
            Return Nothing
        End Get
        Set(value As Decimal)
            Amounts(6) = value
        End Set
    End Property

    Public Property Amount_8 As Decimal
        Get
            If Amounts.ContainsKey(7) Then Return Amounts(7)
            Return Nothing
        End Get
        Set(value As Decimal)
            Amounts(7) = value
        End Set
    End Property

    Public Property Amount_9 As Decimal
        Get
            If Amounts.ContainsKey(8) Then Return Amounts(8)
            Return Nothing
        End Get
        Set(value As Decimal)
            Amounts(8) = value
        End Set
    End Property

    Public Property Amount_10 As Decimal
        Get
            If Amounts.ContainsKey(9) Then Return Amounts(9)
            Return Nothing
        End Get
        Set(value As Decimal)
            Amounts(9) = value
        End Set
    End Property

    Public Property Amount_11 As Decimal
        Get
            If Amounts.ContainsKey(10) Then Return Amounts(10)
            Return Nothing
        End Get
        Set(value As Decimal)
            Amounts(10) = value
        End Set
    End Property

    Public Property Amount_12 As Decimal
        Get
            If Amounts.ContainsKey(11) Then Return Amounts(11)
            Return Nothing
        End Get
        Set(value As Decimal)
            Amounts(11) = value
        End Set
    End Property

    ''' <summary>
    ''' Column index to amount. Sum, Average, _AllZero and NameAndAmounts enumerate every key,
    ''' including any above 11 that has no Amount_N property.
    ''' </summary>
    Public Property Amounts As New Dictionary(Of Integer, Decimal)

    ''' <summary>
    ''' Column end dates keyed like Amounts; the heading methods read them to build Header_N (key
    ''' N-1) and Captions.
    ''' </summary>
    Public Property EndDates As New Dictionary(Of Integer, DateTime)
    Public Property StartDates As New Dictionary(Of Integer, DateTime)

    ''' <summary>
    ''' Column captions keyed like Amounts; each heading method overwrites only the keys present in
    ''' EndDates and leaves any others as they were.
    ''' </summary>
    Public Property Captions As New Dictionary(Of Integer, String)

    Public Property Sorter As Integer = 0
    Public Property Tag As String = ""
    ''' <summary>
    ''' GetChildByAccountNo matches on this field, not on ID.
    ''' </summary>
    Public Property AccountNo As Integer = 0
    Public Property AdditionalCode As String

    Public Sub HeadingsFromStartDate_MonthYear(sDate As DateTime)

        ' Headers step back one month each from this month, so Header_12 is eleven months before
        ' Header_1, all formatted as "MMM yyyy".
        Dim lastMonth As DateTime = Utils.DateFirstDayOfMonth(sDate)

        Header_1 = $"{ lastMonth.AddMonths(0):MMM yyyy}"
        Header_2 = $"{ lastMonth.AddMonths(-1):MMM yyyy}"
        Header_3 = $"{ lastMonth.AddMonths(-2):MMM yyyy}"
        Header_4 = $"{ lastMonth.AddMonths(-3):MMM yyyy}"
        Header_5 = $"{ lastMonth.AddMonths(-4):MMM yyyy}"
        Header_6 = $"{ lastMonth.AddMonths(-5):MMM yyyy}"
        Header_7 = $"{ lastMonth.AddMonths(-6):MMM yyyy}"
        Header_8 = $"{ lastMonth.AddMonths(-7):MMM yyyy}"
        Header_9 = $"{ lastMonth.AddMonths(-8):MMM yyyy}"
        Header_10 = $"{ lastMonth.AddMonths(-9):MMM yyyy}"
        Header_11 = $"{ lastMonth.AddMonths(-10):MMM yyyy}"
        Header_12 = $"{ lastMonth.AddMonths(-11):MMM yyyy}"

        '  for backwards compatibility
        For Each kv As KeyValuePair(Of Integer, DateTime) In EndDates
            ' Captions are built from EndDates, not from sDate, so they can disagree with the
            ' headers set above.
            Captions(kv.Key) = $"{kv.Value:MMM yyyy}"
        Next

    End Sub

    Public Sub Headings_Quarter()

        ' The "yyy" format pads the year to at least three digits and shows a four-digit year in
        ' full; the quarter number comes from the GetQuarter extension.
        Dim _GETQUARTER As Func(Of DateTime, String) = Function(d As DateTime) $"{d:yyy} Q{d.GetQuarter}"

        ' A column index missing from EndDates falls back to DateTime.MinValue, so its header
        ' shows that date's year and quarter rather than being blank.
        Header_1 = _GETQUARTER(EndDates.ValueOrDefault(0, DateTime.MinValue))
        Header_2 = _GETQUARTER(EndDates.ValueOrDefault(1, DateTime.MinValue))
        Header_3 = _GETQUARTER(EndDates.ValueOrDefault(2, DateTime.MinValue))
        Header_4 = _GETQUARTER(EndDates.ValueOrDefault(3, DateTime.MinValue))
        Header_5 = _GETQUARTER(EndDates.ValueOrDefault(4, DateTime.MinValue))
        Header_6 = _GETQUARTER(EndDates.ValueOrDefault(5, DateTime.MinValue))
        Header_7 = _GETQUARTER(EndDates.ValueOrDefault(6, DateTime.MinValue))
        Header_8 = _GETQUARTER(EndDates.ValueOrDefault(7, DateTime.MinValue))
        Header_9 = _GETQUARTER(EndDates.ValueOrDefault(8, DateTime.MinValue))
        Header_10 = _GETQUARTER(EndDates.ValueOrDefault(9, DateTime.MinValue))
        Header_11 = _GETQUARTER(EndDates.ValueOrDefault(10, DateTime.MinValue))
        Header_12 = _GETQUARTER(EndDates.ValueOrDefault(11, DateTime.MinValue))

        '  for backwards compatibility
        For Each kv As KeyValuePair(Of Integer, DateTime) In EndDates
            Captions(kv.Key) = _GETQUARTER(kv.Value)
        Next

    End Sub

    Public Sub Headings_Year()

        ' Same scheme as Headings_Quarter, with only the four-digit year of each end date.
        Dim _GETYEAR As Func(Of DateTime, String) = Function(d As DateTime) $"{d:yyyy}"

        Header_1 = _GETYEAR(EndDates.ValueOrDefault(0, DateTime.MinValue))
        Header_2 = _GETYEAR(EndDates.ValueOrDefault(1, DateTime.MinValue))
        Header_3 = _GETYEAR(EndDates.ValueOrDefault(2, DateTime.MinValue))
        Header_4 = _GETYEAR(EndDates.ValueOrDefault(3, DateTime.MinValue))
        Header_5 = _GETYEAR(EndDates.ValueOrDefault(4, DateTime.MinValue))
        Header_6 = _GETYEAR(EndDates.ValueOrDefault(5, DateTime.MinValue))
        Header_7 = _GETYEAR(EndDates.ValueOrDefault(6, DateTime.MinValue))
        Header_8 = _GETYEAR(EndDates.ValueOrDefault(7, DateTime.MinValue))
        Header_9 = _GETYEAR(EndDates.ValueOrDefault(8, DateTime.MinValue))
        Header_10 = _GETYEAR(EndDates.ValueOrDefault(9, DateTime.MinValue))
        Header_11 = _GETYEAR(EndDates.ValueOrDefault(10, DateTime.MinValue))
        Header_12 = _GETYEAR(EndDates.ValueOrDefault(11, DateTime.MinValue))

        '  for backwards compatibility
        For Each kv As KeyValuePair(Of Integer, DateTime) In EndDates
            Captions(kv.Key) = _GETYEAR(kv.Value)
        Next

    End Sub

    Public Sub Headings_MonthTo()

        ' Looks up the end date by index, so a missing index is formatted from DateTime.MinValue
        ' instead of being skipped.
        Dim _GETDATE As Func(Of Integer, String) = Function(idx As Integer) $"{EndDates.ValueOrDefault(idx, DateTime.MinValue):MMM yyyy}"

        Header_1 = _GETDATE(0)
        Header_2 = _GETDATE(1)
        Header_3 = _GETDATE(2)
        Header_4 = _GETDATE(3)
        Header_5 = _GETDATE(4)
        Header_6 = _GETDATE(5)
        Header_7 = _GETDATE(6)
        Header_8 = _GETDATE(7)
        Header_9 = _GETDATE(8)
        Header_10 = _GETDATE(9)
        Header_11 = _GETDATE(10)
        Header_12 = _GETDATE(11)

        '  for backwards compatibility
        For Each kv As KeyValuePair(Of Integer, DateTime) In EndDates
            ' The key is passed back through _GETDATE, which looks the same date up again.
            Captions(kv.Key) = _GETDATE(kv.Key)
        Next

    End Sub


    ''' <summary>
    ''' Values are copied in the dictionary's enumeration order, not sorted by key.
    ''' </summary>
    Private Function _amounts_as_list() As List(Of Decimal)

        Dim l As New List(Of Decimal)
        For Each kv As KeyValuePair(Of Integer, Decimal) In Amounts
            l.Add(kv.Value)
        Next

        Return l
    End Function

    Public Function PercOfAmount0(idx As Integer) As Decimal

        ' Column 0 is the pivot, so its share is 100 without reading Amounts at all.
        If idx = 0 Then Return 100

        ' Throws KeyNotFoundException when key 0 is missing, even though the Amount_1 getter would
        ' return 0.
        Dim pivot_amount As Decimal = Amounts(0)
        Dim amount As Decimal
        ' When idx is missing, TryGetValue leaves amount at 0, so the result is 0.
        Amounts.TryGetValue(idx, amount)

        Dim percofamount As Decimal
        If pivot_amount = 0 Then
            percofamount = 0
        Else
            ' For example, a pivot of 200 and amount 50 give 25. Math.Round rounds midpoints to
            ' even, so 12.5 becomes 12.
            percofamount = ((amount / pivot_amount) * 100)
        End If

        '  return the rounded result
        Return Math.Round(percofamount, 0)

    End Function


    ''' <summary>
    ''' Returns an array of Name followed by Amounts. 
    ''' </summary>
    Public Function NameAndAmounts() As Object()
        ' Element 0 is Name, and every amount follows as a string such as "150 (75%)" for a pivot
        ' of 200.
        Dim l As New List(Of Object)
        l.Add(Name)

        ' Throws when key 0 is missing, as in PercOfAmount0. The pivot column itself shows 100%,
        ' or 0% when the pivot is zero.
        Dim pivot_amount As Decimal = Amounts(0)
        For Each kv As KeyValuePair(Of Integer, Decimal) In Amounts
            Dim percofamount As Decimal
            If pivot_amount = 0 Then
                percofamount = 0
            Else
                percofamount = ((kv.Value / pivot_amount) * 100)
            End If

            '  return the rounded result
            l.Add($"{kv.Value} ({Math.Round(percofamount, 0 )}%)")
        Next

        Return l.ToArray

    End Function

    ''' <summary>
    ''' Enumerable.Average throws InvalidOperationException when Amounts is empty.
    ''' </summary>
    Public Overridable Function Average() As Decimal
        Dim l As List(Of Decimal) = _amounts_as_list()
        Return l.Average()
    End Function

    ''' <summary>
    ''' Returns 0 when Amounts is empty.
    ''' </summary>
    Public Function Sum() As Decimal
        Dim l As List(Of Decimal) = _amounts_as_list()
        Return l.Sum()
    End Function

    ''' <summary>
    ''' True only when every own amount and every amount in every descendant is zero; a row with no
    ''' amounts counts as zero. Deep trees recurse once per level.
    ''' </summary>
    Public ReadOnly Property _AllZero As Boolean
        Get

            ' zero values in own amounts ?
            For Each v As Decimal In _amounts_as_list()
                If v <> 0 Then Return False
            Next

            '  then look deeper
            For Each ent As StatementEntry In Children
                If Not ent._AllZero Then Return False
            Next

            '  everything is zero
            Return True

        End Get

    End Property

    ''' <summary>
    ''' Percent change of a1 relative to a2, rounded to a whole number with midpoints to even. For
    ''' example, 150 against 120 gives 25 and 90 against 120 gives -25. Against a2 = 0, any non-zero
    ''' a1, even a negative one, gives 100, and 0 gives 0.
    ''' </summary>
    Private Function _percer(a1 As Decimal, a2 As Decimal) As Decimal

        Dim d As Decimal = 0.0
        If a2 = 0 Then
            '  compared to 0
            '  zero values--  0 - 0 = 0
            If a1 = 0 Then
                d = 0
            Else
                d = 100
            End If
        Else
            d = ((a1 - a2) / a2) * 100
        End If

        d = Math.Round(d, 0)

        Return d

    End Function

    ''' <summary>
    ''' Returns a1 - a2. For example, ChangeDiff_1 with Amount_1=150 and Amount_2=120 gives 30,
    ''' while ChangePerc_1 for the same pair gives 25.
    ''' </summary>
    Private Function _differ(a1 As Decimal, a2 As Decimal) As Decimal

        Dim d As Decimal = 0.0
        d = a1 - a2
        Return d

    End Function

    ''' <summary>
    ''' Each ChangePerc_N compares Amount_N with Amount_N+1, the next column, so there are eleven of
    ''' them and none for Amount_12.
    ''' </summary>
    Public ReadOnly Property ChangePerc_1 As Decimal
        Get

            Return _percer(Amount_1, Amount_2)

        End Get
    End Property

    Public ReadOnly Property ChangePerc_2 As Decimal
        Get

            Return _percer(Amount_2, Amount_3)

        End Get
    End Property

    Public ReadOnly Property ChangePerc_3 As Decimal
        Get

            Return _percer(Amount_3, Amount_4)

        End Get
    End Property

    Public ReadOnly Property ChangePerc_4 As Decimal
        Get

            Return _percer(Amount_4, Amount_5)

        End Get
    End Property


    Public ReadOnly Property ChangePerc_5 As Decimal
        Get

            Return _percer(Amount_5, Amount_6)

        End Get
    End Property


    Public ReadOnly Property ChangePerc_6 As Decimal
        Get

            Return _percer(Amount_6, Amount_7)

        End Get
    End Property

    Public ReadOnly Property ChangePerc_7 As Decimal
        Get

            Return _percer(Amount_7, Amount_8)

        End Get
    End Property

    Public ReadOnly Property ChangePerc_8 As Decimal
        Get

            Return _percer(Amount_8, Amount_9)

        End Get
    End Property

    Public ReadOnly Property ChangePerc_9 As Decimal
        Get

            Return _percer(Amount_9, Amount_10)

        End Get
    End Property

    Public ReadOnly Property ChangePerc_10 As Decimal
        Get

            Return _percer(Amount_10, Amount_11)

        End Get
    End Property

    Public ReadOnly Property ChangePerc_11 As Decimal
        Get

            Return _percer(Amount_11, Amount_12)

        End Get
    End Property

    ''' <summary>
    ''' Only the first three column pairs have a ChangeDiff_N property; each is Amount_N minus
    ''' Amount_N+1.
    ''' </summary>
    Public ReadOnly Property ChangeDiff_1 As Decimal
        Get

            Return _differ(Amount_1, Amount_2)

        End Get
    End Property

    Public ReadOnly Property ChangeDiff_2 As Decimal
        Get

            Return _differ(Amount_2, Amount_3)

        End Get
    End Property

    Public ReadOnly Property ChangeDiff_3 As Decimal
        Get

            Return _differ(Amount_3, Amount_4)

        End Get
    End Property

    Public Property IsSectionHeader As Boolean = False


    Public Property Children As New List(Of StatementEntry)
    Public Property Totals As New List(Of StatementEntry)

    Public Property IsExpense As Boolean = False

    ''' <summary>
    ''' Searches direct children only, not grandchildren, and returns the first match or Nothing.
    ''' </summary>
    Public Function GetChildByAccountNo(accountno As Integer) As StatementEntry
        For Each ent As StatementEntry In Children
            If ent.AccountNo = accountno Then Return ent
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Also searches direct children only and returns the first row whose AcctypeCode equals
    ''' acctype, or Nothing.
    ''' </summary>
    Public Function GetChildByAccType(acctype As String) As StatementEntry
        For Each ent As StatementEntry In Children
            If ent.AcctypeCode = acctype Then Return ent
        Next

        Return Nothing
    End Function


    Public Property AcctypeCode As String
    Public Property AccTypeSection As String

    ''' <summary>
    ''' Column titles set by the heading methods; Header_N labels the amount at key N-1.
    ''' </summary>
    Public Property Header_1 As String
    Public Property Header_2 As String
    Public Property Header_3 As String
    Public Property Header_4 As String
    Public Property Header_5 As String
    Public Property Header_6 As String
    Public Property Header_7 As String
    Public Property Header_8 As String
    Public Property Header_9 As String
    Public Property Header_10 As String
    Public Property Header_11 As String
    Public Property Header_12 As String


    ''' <summary>
    ''' Top-level rows are kept even when all zero; only their descendants are pruned. The list is
    ''' changed in place and returned as the same instance.
    ''' </summary>
    Public Shared Function _RemoveZero(lst As List(Of StatementEntry)) As List(Of StatementEntry)
        For Each ent As StatementEntry In lst
            If ent Is Nothing Then Continue For
            ent.Children = _RemoveZeroAndRoot(ent.Children)
        Next

        Return lst
    End Function

    ''' <summary>
    ''' Drops Nothing rows and all-zero rows at this level and recurses into each survivor's
    ''' children, so a non-zero row keeps only non-zero descendants.
    ''' </summary>
    Public Shared Function _RemoveZeroAndRoot(lst As List(Of StatementEntry)) As List(Of StatementEntry)
        Dim zeros As New List(Of StatementEntry)

        For Each ent As StatementEntry In lst
            If ent Is Nothing Then
                zeros.Add(ent)
            ElseIf ent._AllZero Then
                zeros.Add(ent)
            Else
                ent.Children = _RemoveZeroAndRoot(ent.Children)
            End If


        Next

        ' Removal waits until the loop ends because changing a List while For Each enumerates it
        ' throws InvalidOperationException.
        For Each z As StatementEntry In zeros
            lst.Remove(z)
        Next

        Return lst

    End Function

    ''' <summary>
    ''' The root itself is not added; only its descendants are, parent before children. Passing an
    ''' existing list appends to it.
    ''' </summary>
    Public Shared Function Flatten(root As StatementEntry, Optional ByRef thelist As List(Of StatementEntry) = Nothing) As List(Of StatementEntry)
        If thelist Is Nothing Then thelist = New List(Of StatementEntry)

        Flatten(root.Children, thelist)

        Return thelist
    End Function

    Public Shared Function Flatten(inlist As IEnumerable(Of StatementEntry), Optional ByRef thelist As List(Of StatementEntry) = Nothing) As List(Of StatementEntry)
        If thelist Is Nothing Then thelist = New List(Of StatementEntry)

        For Each ent As StatementEntry In inlist
            thelist.Add(ent)
            ' A Nothing row is still added to the result but has no children to descend into.
            If ent Is Nothing Then Continue For

            ' Recursing over a copy means the recursive call never enumerates the entry's own
            ' Children list directly.
            Dim thechildren As New List(Of StatementEntry)(ent.Children)
            Flatten(thechildren, thelist)
        Next

        Return thelist
    End Function

End Class
End Namespace
