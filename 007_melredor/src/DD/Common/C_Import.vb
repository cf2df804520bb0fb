' Models one C_IMPORT row as a change-tracked object with five scalar columns and twenty optional
' links to rows of other tables. Public setters pass each value through PropertyModify, cut
' strings to their column lengths, compare with the stored value and call PropertyHasChanged only
' on a real change. A link setter may first ask the data context _ddx whether the target exists.
' Each link pairs a number field with a cached record that its load method fills, its number
' setter empties and its set method replaces. _FromDictionary, _FromSQLReader and _ToDictionary
' bypass all of this and work on the backing fields.
#Region "Imports"

Imports System.ComponentModel
Imports melredor.GL
Imports melredor.Supplier
Imports melredor.Invoice
Imports melredor.Customer
Imports melredor.Employee
Imports melredor.Stock

#End Region

Namespace DD.Common

    ''' <summary>
    ''' One C_IMPORT row. It holds the scalar fields importno, extprikey, prikey, source and tbl,
    ''' plus twenty optional link numbers. Each link number comes with a lazily loaded record
    ''' property and load, unload, set and is-loaded helpers, and all twenty follow the rules
    ''' written out at dbcontactdetail_no. Because the class has DataContract,
    ''' DataContractSerializer and Json.NET both write only the DataMember properties. Serializable
    ''' lets BinaryFormatter copy private fields, and those include any cached linked records.
    ''' </summary>
    <Serializable()> <System.Runtime.Serialization.DataContract()> Public Class C_Import
        Inherits DDbase

#Region "Properties"

        ''' <summary>
        ''' IgnoreDataMember keeps the mapping members __table, __primarykey and __pkcolname out of
        ''' every serialized form.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __table As String
            Get
                ' The name is a literal and is not taken from the class. The exception messages in
                ' the link setters name the owner as C_Import, so both spellings refer to the same
                ' row type.
                Return "C_IMPORT"
            End Get
        End Property

        ''' <summary>
        ''' Get returns importno boxed. Set converts with CInt and then goes through the importno
        ''' setter, so PropertyModify and the change notification both run. CInt rounds halves to
        ''' even: 2.5 becomes 2 and 3.5 becomes 4. A value outside the Int32 range throws
        ''' OverflowException.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Public Overrides Property __primarykey As Object
            Get
                ' The Int32 is boxed on each read, so callers get an Object holding 0 for a row
                ' whose importno was never assigned.
                Return Me.importno
            End Get
            Set(value As Object)
                ' CInt turns a Nothing argument into 0 and parses a numeric string, so "17" gives
                ' 17. A non-numeric string throws InvalidCastException before the importno setter
                ' runs.
                Me.importno = CInt(value)
            End Set
        End Property

        <System.Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                ' Must stay equal to the "importno" key used in _Fields, _FromDictionary,
                ' _ToDictionary and _FromSQLReader.
                Return "importno"
            End Get
        End Property

        ''' <summary>
        ''' Gives "0" for a row whose importno was never set. It has no DataMember, so it is not
        ''' serialized.
        ''' </summary>
        Public ReadOnly Property importno_NiceID As String
            Get
                ' This reads through the overridable importno property rather than the field, so a
                ' subclass that overrides importno changes this text as well. A negative key such
                ' as -3 comes out as "-3".
                Return Me.importno.ToString
            End Get
        End Property

#End Region

#Region "Fields"

        ''' <summary>
        ''' _FromDictionary and _FromSQLReader write this field directly and turn a DBNull into 0.
        ''' After loading, a NULL column and a stored 0 therefore look the same here.
        ''' </summary>
        Private _importno As Int32
        <System.Runtime.Serialization.DataMember> Public Overridable Property importno As Int32
            Get
                Return _importno
            End Get
            Set(value As Int32)
                ' importno keeps 0 as a real value. Unlike the link numbers, it is never turned
                ' into Nothing.
                Dim changed As Boolean = False
                ' PropertyModify runs before the comparison, so the change test and the stored
                ' value both use whatever it returns.
                value = PropertyModify("importno", value)
                ' If PropertyModify hands back its input, assigning 7 over a stored 7 leaves
                ' changed False, so nothing is written or notified. Assigning 8 stores 8 and calls
                ' PropertyHasChanged once with the name importno.
                If Me._importno <> value Then changed = True
                If changed Then
                    Me._importno = value
                    PropertyHasChanged("importno")
                End If
            End Set
        End Property


        ''' <summary>
        ''' The 100-character cap holds only for text that came through the extprikey setter. The
        ''' bulk loaders can put longer text here, and _ToDictionary then passes it on as held.
        ''' </summary>
        Private _extprikey As String
        <System.Runtime.Serialization.DataMember> Public Overridable Property extprikey As String
            Get
                Return _extprikey
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' A value longer than 100 characters keeps only its first 100, so a 130-character
                ' value loses its last 30. Cutting sets the change flag on its own, which means
                ' the notification fires even when the cut value equals the stored one.
                If Not value Is Nothing AndAlso value.Length > 100 Then value = value.Substring(0, 100) : changed = True
                ' PropertyModify gets the text after the cut, so it never sees more than 100
                ' characters from this setter. Whatever it returns is stored without a second cut,
                ' even if it is longer.
                value = PropertyModify("extprikey", value)
                ' Nothing and an empty string count as different values. String.Equals is ordinal
                ' and case-sensitive, so "abc" replacing "ABC" is a change.
                If value Is Nothing Then If Me._extprikey IsNot Nothing Then changed = True
                ' When the stored value is Nothing, Equals on a non-Nothing value returns False.
                ' The first assignment of any text, even an empty string, is therefore a change.
                If value IsNot Nothing Then If Not value.Equals(Me._extprikey) Then changed = True
                If changed Then
                    Me._extprikey = value
                    PropertyHasChanged("extprikey")
                End If
            End Set
        End Property


        ''' <summary>
        ''' DBNull from the bulk loaders also becomes 0 here, the same as for importno.
        ''' </summary>
        Private _prikey As Int32
        <System.Runtime.Serialization.DataMember> Public Overridable Property prikey As Int32
            Get
                Return _prikey
            End Get
            Set(value As Int32)
                ' As with importno, 0 is stored as given and not treated as empty.
                Dim changed As Boolean = False
                value = PropertyModify("prikey", value)
                ' Example: if PropertyModify returns its input, assigning 0 over a stored 5 stores
                ' 0 and notifies. prikey has no empty state distinct from 0.
                If Me._prikey <> value Then changed = True
                If changed Then
                    Me._prikey = value
                    PropertyHasChanged("prikey")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Holds at most 200 characters when set through source. The bulk loaders do not enforce
        ''' that limit.
        ''' </summary>
        Private _source As String
        <System.Runtime.Serialization.DataMember> Public Overridable Property source As String
            Get
                Return _source
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' source is cut at 200 characters, twice the limit of extprikey and tbl, and the
                ' same forced-change rule applies. A 250-character source keeps its first 200 and
                ' always notifies.
                If Not value Is Nothing AndAlso value.Length > 200 Then value = value.Substring(0, 200) : changed = True
                ' PropertyModify runs after the 200-character cut. A forced change from the cut
                ' stays set whatever PropertyModify returns, because nothing below resets the flag
                ' to False.
                value = PropertyModify("source", value)
                If value Is Nothing Then If Me._source IsNot Nothing Then changed = True
                If value IsNot Nothing Then If Not value.Equals(Me._source) Then changed = True
                If changed Then
                    Me._source = value
                    PropertyHasChanged("source")
                End If
            End Set
        End Property


        ''' <summary>
        ''' tbl repeats the extprikey logic with its own copy of the 100-character limit, so
        ''' changing one limit does not change the other.
        ''' </summary>
        Private _tbl As String
        <System.Runtime.Serialization.DataMember> Public Overridable Property tbl As String
            Get
                Return _tbl
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                ' tbl is cut at 100 characters, and the cut alone forces a change, as with
                ' extprikey.
                If Not value Is Nothing AndAlso value.Length > 100 Then value = value.Substring(0, 100) : changed = True
                value = PropertyModify("tbl", value)
                If value Is Nothing Then If Me._tbl IsNot Nothing Then changed = True
                If value IsNot Nothing Then If Not value.Equals(Me._tbl) Then changed = True
                If changed Then
                    Me._tbl = value
                    PropertyHasChanged("tbl")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Nothing means no link. The number setter never leaves 0 here, but _FromDictionary,
        ''' _FromSQLReader and setDbcontactdetail_ can, because they skip the zero rule. A stored 0
        ''' then counts as a link in every HasValue test in this class.
        ''' </summary>
        Private _dbcontactdetail_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property dbcontactdetail_no() As Integer?
            Get
                Return Me._dbcontactdetail_no
            End Get
            Set(ByVal value As Integer?)
                ' A link number of 0 is stored as Nothing, so 0 and Nothing both mean no
                ' Dbcontactdetail is linked. Assigning 0 over 12 clears the link and notifies,
                ' while assigning 0 to an empty link does nothing. This rule runs before
                ' PropertyModify, so PropertyModify receives Nothing, never 0.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                ' The zero rule does not run again on what PropertyModify returns. If it returned
                ' 0, that 0 would pass the HasValue tests below and be stored as a link.
                value = PropertyModify("dbcontactdetail_no", value)
                ' Nothing against Nothing is no change. Nothing against a number, or two different
                ' numbers, is a change. Setting the same number again skips both the database
                ' check and the notification.
                If (Not value.HasValue) Then
                    If (Me._dbcontactdetail_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._dbcontactdetail_no)) Then
                    changed = True
                End If
                If changed Then
                    ' The existence query runs only under all of these conditions: a real change
                    ' to a non-empty value, an attached data context, a context that is not
                    ' loading, and __checkForeignExists set. Clearing a link never queries the
                    ' database. Values assigned while _ddx._loading is set go in unchecked.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' The check runs before any field is touched. If it throws
                        ' DatabaseNotFoundException, the old number, the cached record and the
                        ' change state all stay as they were.
                        If Not _ddx.Exists(Of Dbcontactdetail)(value) Then Throw New DatabaseNotFoundException(String.Format("DBCONTACTDETAIL #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    ' The cached record is dropped before the new number is stored. A later read
                    ' of Dbcontactdetail_ therefore cannot return the record for the old number.
                    Me._Dbcontactdetail_ = Nothing
                    Me._dbcontactdetail_no = value
                    ' The cache and the number are both updated before this call. Any code it runs
                    ' that reads Dbcontactdetail_ therefore sees the new number with an empty
                    ' cache and, under __AutoLoad, loads the new record.
                    Me.PropertyHasChanged("dbcontactdetail_no")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Nothing here means either that no link is set or that the linked record has not been
        ''' loaded yet. The getter tells the two apart by checking dbcontactdetail_no first.
        ''' </summary>
        Private _Dbcontactdetail_ As Dbcontactdetail = Nothing
        ''' <summary>
        ''' JsonIgnore and IgnoreDataMember keep the record out of JSON and DataContract output.
        ''' Only dbcontactdetail_no is written, and the record must be loaded again after reading.
        ''' Browsable(True) keeps the record visible to property grids.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)>
        Public Overridable ReadOnly Property Dbcontactdetail_() As Dbcontactdetail
            Get
                ' With no link, the getter returns Nothing at once and never touches the data
                ' context, whatever __AutoLoad holds.
                If Not Me._dbcontactdetail_no.HasValue Then Return Nothing
                ' A cached record is returned as is, and its key is not compared with
                ' dbcontactdetail_no here. If _FromDictionary changes the number to 9 while record
                ' 5 is cached, this getter still returns record 5 until loadDbcontactdetail_ or
                ' unloadDbcontactdetail_ is called.
                If Me._Dbcontactdetail_ Is Nothing Then
                    ' With __AutoLoad on and no data context, loadDbcontactdetail_ returns
                    ' silently. In that case this getter returns Nothing even though
                    ' dbcontactdetail_no holds a number. With __AutoLoad off, callers must run
                    ' loadDbcontactdetail_ first, or the line below throws.
                    If Me.__AutoLoad Then
                        ' cached keeps its default of False, so a load started by this getter
                        ' always goes through ddx.Load and never LoadCached.
                        Me.loadDbcontactdetail_(False)
                    Else
                        Throw New Exception("Attempted to access Dbcontactdetail_ before calling loadDbcontactdetail_ [DBCONTACTDETAIL]")
                    End If
                End If
                ' If Load returned Nothing, the cache stays empty and Nothing is returned. Under
                ' __AutoLoad, each later read calls the loader again.
                Return Me._Dbcontactdetail_
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing, not an empty string, when no link is set. Otherwise it returns the
        ''' plain number, such as "42".
        ''' </summary>
        Public ReadOnly Property dbcontactdetail_no_NiceID As String
            Get
                If Not Me.dbcontactdetail_no.HasValue Then Return Nothing
                ' id is still an Integer?, and its ToString gives the digits of the held value.
                ' The property is read rather than the field, so an override of dbcontactdetail_no
                ' decides the text.
                Dim id = Me.dbcontactdetail_no
                Return id.ToString
            End Get
        End Property

        ''' <summary>
        ''' Looks only at the cached field. It does not check that the cached record's key still
        ''' matches dbcontactdetail_no.
        ''' </summary>
        Public Function isloadedDbcontactdetail_() As Boolean
            ' A real change through the number setter empties the cache, so this reports False
            ' until a load or a set call fills it again.
            If Me._Dbcontactdetail_ Is Nothing Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Drops only the cached record; dbcontactdetail_no keeps its number. The next read of
        ''' Dbcontactdetail_ loads again under __AutoLoad and throws without it.
        ''' </summary>
        Public Sub unloadDbcontactdetail_()
            Me._Dbcontactdetail_ = Nothing
        End Sub

        ''' <summary>
        ''' reload forces a fetch even when a record is cached. cached chooses LoadCached over Load
        ''' for that fetch, so reload with cached still goes through LoadCached.
        ''' </summary>
        Public Sub loadDbcontactdetail_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            ' The context is copied to a local once, so every step below uses the same instance
            ' even if _ddx is reassigned while the load runs.
            Dim ddx = Me._ddx
            ' Without a data context, this is a silent no-op under __AutoLoad and an exception
            ' otherwise. In the silent case, any cached record stays in place.
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadDbcontactdetail_")
                End If
            End If
            ' An empty link also clears any leftover cached record, and it returns without a
            ' database call.
            If Not Me._dbcontactdetail_no.HasValue Then Me._Dbcontactdetail_ = Nothing : Return
            ' Without reload, a cached record is kept only while its primary key still equals
            ' dbcontactdetail_no. The two can drift apart because _FromDictionary and
            ' _FromSQLReader write the number field directly and leave the cached record in place.
            ' For example, if record 5 is cached and the field now holds 9, this jumps to LOADDATA
            ' and fetches record 9.
            If (Not Me._Dbcontactdetail_ Is Nothing) AndAlso Not reload Then
                If Me._Dbcontactdetail_ IsNot Nothing AndAlso CType(Me._Dbcontactdetail_, Global.melredor.Customer.Dbcontactdetail).__primarykey <> Me._dbcontactdetail_no Then
                    GoTo LOADDATA
                End If
                ' A record is cached, reload is False and the keys match, so nothing is fetched.
                Return
            End If

' Execution reaches here by falling through when nothing is cached or reload is True, and by GoTo
' when the cached key is stale. Whatever the context returns overwrites the cache, Nothing
' included.
LOADDATA:
            ' Example: reload True with cached False always calls Load, even when the cached key
            ' matches. reload False with cached True calls LoadCached only when the cache is empty
            ' or stale.
            If cached Then
                Me._Dbcontactdetail_ = ddx.LoadCached(Of Dbcontactdetail)(Me._dbcontactdetail_no)
            Else
                Me._Dbcontactdetail_ = ddx.Load(Of Dbcontactdetail)(Me._dbcontactdetail_no)
            End If
        End Sub

        ''' <summary>
        ''' Links a record object directly and takes the number from that object's primary key.
        ''' Unlike the dbcontactdetail_no setter, it skips PropertyModify, the zero-to-Nothing rule
        ''' and the database existence check.
        ''' </summary>
        Public Sub setDbcontactdetail_(ByVal ob As Dbcontactdetail)
            Dim changed As Boolean
            ' First guess at the change flag. A different instance from the cached one counts as a
            ' change, and anything counts as a change when nothing was cached. The key comparison
            ' below can still override this guess.
            If Me.isloadedDbcontactdetail_() Then
                ' This reads the getter, not the field. The record is known to be cached, so the
                ' getter never loads here. With dbcontactdetail_no empty, though, it yields
                ' Nothing even while a record is still cached.
                If (Me.Dbcontactdetail_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            ' The passed object is cached before the keys are compared, so it replaces the cached
            ' instance even when no change is reported.
            Me._Dbcontactdetail_ = ob
            ' Passing Nothing clears the number and keeps the first guess at the flag. Clearing a
            ' link that is already empty and was never loaded therefore still reports a change.
            If ob Is Nothing Then
                ' The cache was set to Nothing just above, so isloadedDbcontactdetail_ and the
                ' getter now both report no link.
                Me._dbcontactdetail_no = Nothing
            Else
                ' Equal keys force the flag to False. This holds even when a different instance
                ' with the same key has just replaced the cached one, so only a new number reports
                ' a change.
                If Me._dbcontactdetail_no.HasValue AndAlso Me._dbcontactdetail_no = CType(ob, Global.melredor.Customer.Dbcontactdetail).__primarykey Then
                    ' Example: dbcontactdetail_no is 7 and nothing is cached. Passing a record
                    ' with key 7 first guesses a change, and this line then clears it. The record
                    ' is now cached, the number stays 7 and nothing is notified.
                    changed = False
                Else
                    ' Convert.ToInt32 throws OverflowException for a key outside the Int32 range,
                    ' and InvalidCastException or FormatException for a key it cannot convert. A
                    ' record whose key is 0 is stored here as 0, not as Nothing.
                    Me._dbcontactdetail_no = Convert.ToInt32(CType(ob, Global.melredor.Customer.Dbcontactdetail).__primarykey)
                    ' Example: with 7 stored, passing a record with key 9 caches it, stores 9 and
                    ' notifies. The notification name is the same as for assigning 9 to the
                    ' number, but no existence query runs.
                    changed = True
                End If
            End If
            ' The notification names the number property, just as the dbcontactdetail_no setter
            ' does.
            If changed Then Me.PropertyHasChanged("dbcontactdetail_no")
        End Sub


        ''' <summary>
        ''' Nothing means no Dbconversations link. A 0 can still reach this field from
        ''' _FromDictionary, _FromSQLReader or setDbconversations_, and HasValue then treats it as a
        ''' link to record 0.
        ''' </summary>
        Private _dbconversations_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property dbconversations_no() As Integer?
            Get
                Return Me._dbconversations_no
            End Get
            Set(ByVal value As Integer?)
                ' Same zero rule as dbcontactdetail_no: 0 becomes Nothing before PropertyModify,
                ' so assigning 0 unlinks Dbconversations.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("dbconversations_no", value)
                If (Not value.HasValue) Then
                    If (Me._dbconversations_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._dbconversations_no)) Then
                    changed = True
                End If
                If changed Then
                    ' Queried only for a new non-empty value, with a data context attached and not
                    ' loading, and __checkForeignExists set. A failure throws before any field
                    ' changes.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' value is passed still wrapped as an Integer?. It holds a number here
                        ' because the HasValue test in the enclosing condition guards this call.
                        If Not _ddx.Exists(Of Dbconversations)(value) Then Throw New DatabaseNotFoundException(String.Format("DBCONVERSATIONS #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Dbconversations_ = Nothing
                    Me._dbconversations_no = value
                    Me.PropertyHasChanged("dbconversations_no")
                End If
            End Set
        End Property

        Private _Dbconversations_ As Dbconversations = Nothing
        ''' <summary>
        ''' Loads on first read under __AutoLoad and throws otherwise. It returns Nothing when
        ''' dbconversations_no is empty or no data context is attached.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)>
        Public Overridable ReadOnly Property Dbconversations_() As Dbconversations
            Get
                If Not Me._dbconversations_no.HasValue Then Return Nothing
                ' The getter does not compare the cached record's key with dbconversations_no. A
                ' mismatch left by the bulk loaders is caught only inside loadDbconversations_,
                ' which this getter calls only while the cache is empty.
                If Me._Dbconversations_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadDbconversations_(False)
                    Else
                        Throw New Exception("Attempted to access Dbconversations_ before calling loadDbconversations_ [DBCONVERSATIONS]")
                    End If
                End If
                Return Me._Dbconversations_
            End Get
        End Property

        Public ReadOnly Property dbconversations_no_NiceID As String
            Get
                ' Returns Nothing rather than "" for no link. Callers that concatenate it with &
                ' get empty text, while callers that test for Nothing can tell no link from a
                ' link.
                If Not Me.dbconversations_no.HasValue Then Return Nothing
                Dim id = Me.dbconversations_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedDbconversations_() As Boolean
            ' Example: after setDbconversations_(Nothing) this returns False and
            ' dbconversations_no is Nothing. After unloadDbconversations_ it also returns False,
            ' but the number is kept.
            If Me._Dbconversations_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadDbconversations_()
            ' This forces the next read to fetch fresh data without changing the link. The number
            ' and the change state stay as they are, so nothing is notified.
            Me._Dbconversations_ = Nothing
        End Sub

        Public Sub loadDbconversations_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            ' Under __AutoLoad, a missing context makes this return before the empty-link test. If
            ' _FromDictionary has cleared dbconversations_no, a stale cached record survives and
            ' isloadedDbconversations_ still reports True.
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadDbconversations_")
                End If
            End If
            ' A context is attached at this point. The cache is cleared here, so a record left
            ' behind after a bulk loader cleared the number is dropped on the next load call.
            If Not Me._dbconversations_no.HasValue Then Me._Dbconversations_ = Nothing : Return
            If (Not Me._Dbconversations_ Is Nothing) AndAlso Not reload Then
                ' A cached record whose key no longer matches dbconversations_no is fetched again,
                ' even without reload. This can happen after _FromDictionary or _FromSQLReader.
                If Me._Dbconversations_ IsNot Nothing AndAlso CType(Me._Dbconversations_, Global.melredor.Customer.Dbconversations).__primarykey <> Me._dbconversations_no Then
                    GoTo LOADDATA
                End If
                ' The cache and the number agree, so the existing instance is kept and no query
                ' runs.
                Return
            End If

LOADDATA:
            ' With cached True, both a first load and a forced reload go through LoadCached. What
            ' LoadCached returns, including Nothing, replaces the cache.
            If cached Then
                Me._Dbconversations_ = ddx.LoadCached(Of Dbconversations)(Me._dbconversations_no)
            Else
                Me._Dbconversations_ = ddx.Load(Of Dbconversations)(Me._dbconversations_no)
            End If
        End Sub

        ''' <summary>
        ''' Skips PropertyModify, the zero rule and the existence check. A record whose key equals
        ''' the stored number reports no change.
        ''' </summary>
        Public Sub setDbconversations_(ByVal ob As Dbconversations)
            Dim changed As Boolean
            If Me.isloadedDbconversations_() Then
                ' Example: with record A cached for number 4, passing A again sets changed False
                ' here. The key test below keeps it False, so nothing is reported.
                If (Me.Dbconversations_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Dbconversations_ = ob
            If ob Is Nothing Then
                Me._dbconversations_no = Nothing
            Else
                If Me._dbconversations_no.HasValue AndAlso Me._dbconversations_no = CType(ob, Global.melredor.Customer.Dbconversations).__primarykey Then
                    changed = False
                Else
                    ' A record whose key is 0 is stored as 0 here and reported as a change. The
                    ' next getter read sees HasValue True and returns the passed record from the
                    ' cache.
                    Me._dbconversations_no = Convert.ToInt32(CType(ob, Global.melredor.Customer.Dbconversations).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("dbconversations_no")
        End Sub


        ''' <summary>
        ''' The setter writes this number through the zero rule and PropertyModify. The bulk loaders
        ''' and setDbmaster_ write it directly.
        ''' </summary>
        Private _dbmaster_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property dbmaster_no() As Integer?
            Get
                Return Me._dbmaster_no
            End Get
            Set(ByVal value As Integer?)
                ' 0 is stored as Nothing, so both mean no Dbmaster link, and PropertyModify never
                ' sees 0.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                ' PropertyModify receives Nothing for both an assigned Nothing and an assigned 0,
                ' so it cannot tell the two apart.
                value = PropertyModify("dbmaster_no", value)
                If (Not value.HasValue) Then
                    If (Me._dbmaster_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._dbmaster_no)) Then
                    changed = True
                End If
                If changed Then
                    ' The Dbmaster existence query runs only for a real change to a number,
                    ' outside loading, with __checkForeignExists on. A missing row throws before
                    ' anything changes.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' In the condition above, Not applies only to _ddx._loading, and And also
                        ' evaluates __checkForeignExists. The query therefore runs only when
                        ' loading is off and checks are on.
                        If Not _ddx.Exists(Of Dbmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Dbmaster_ = Nothing
                    Me._dbmaster_no = value
                    Me.PropertyHasChanged("dbmaster_no")
                End If
            End Set
        End Property

        Private _Dbmaster_ As Dbmaster = Nothing
        <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)>
        Public Overridable ReadOnly Property Dbmaster_() As Dbmaster
            Get
                ' An empty link means no access to the context at all. Reading Dbmaster_ on a
                ' detached row with an empty link never throws, even with __AutoLoad off.
                If Not Me._dbmaster_no.HasValue Then Return Nothing
                If Me._Dbmaster_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadDbmaster_(False)
                    Else
                        Throw New Exception("Attempted to access Dbmaster_ before calling loadDbmaster_ [DBMASTER]")
                    End If
                End If
                Return Me._Dbmaster_
            End Get
        End Property

        Public ReadOnly Property dbmaster_no_NiceID As String
            Get
                If Not Me.dbmaster_no.HasValue Then Return Nothing
                Dim id = Me.dbmaster_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedDbmaster_() As Boolean
            If Me._Dbmaster_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadDbmaster_()
            Me._Dbmaster_ = Nothing
        End Sub

        Public Sub loadDbmaster_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            ' Without __AutoLoad, a detached row throws here even when dbmaster_no is empty,
            ' because the context test comes before the empty-link test.
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadDbmaster_")
                End If
            End If
            If Not Me._dbmaster_no.HasValue Then Me._Dbmaster_ = Nothing : Return
            If (Not Me._Dbmaster_ Is Nothing) AndAlso Not reload Then
                ' Refetches when the cached Dbmaster no longer carries the key in dbmaster_no,
                ' even though reload is False.
                If Me._Dbmaster_ IsNot Nothing AndAlso CType(Me._Dbmaster_, Global.melredor.Customer.Dbmaster).__primarykey <> Me._dbmaster_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                Me._Dbmaster_ = ddx.LoadCached(Of Dbmaster)(Me._dbmaster_no)
            Else
                Me._Dbmaster_ = ddx.Load(Of Dbmaster)(Me._dbmaster_no)
            End If
        End Sub

        ''' <summary>
        ''' Unlike the dbmaster_no setter, this does no existence check and no zero rule. Equal keys
        ''' report no change, even for a new instance.
        ''' </summary>
        Public Sub setDbmaster_(ByVal ob As Dbmaster)
            Dim changed As Boolean
            If Me.isloadedDbmaster_() Then
                If (Me.Dbmaster_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Dbmaster_ = ob
            If ob Is Nothing Then
                Me._dbmaster_no = Nothing
            Else
                ' Example: dbmaster_no is 3 and record B with key 3 is cached. Passing a different
                ' instance C with key 3 guesses a change above, caches C, and this test resets
                ' changed to False. C replaces B without notification.
                If Me._dbmaster_no.HasValue AndAlso Me._dbmaster_no = CType(ob, Global.melredor.Customer.Dbmaster).__primarykey Then
                    changed = False
                Else
                    ' The passed record was cached before this conversion runs. If Convert.ToInt32
                    ' throws, the record stays cached while dbmaster_no keeps its old value.
                    Me._dbmaster_no = Convert.ToInt32(CType(ob, Global.melredor.Customer.Dbmaster).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("dbmaster_no")
        End Sub


        ''' <summary>
        ''' Holds Nothing or any non-zero number, negative ones included. A 0 appears only when a
        ''' bulk loader or setDbmasteraddress_ writes it.
        ''' </summary>
        Private _dbmasteraddress_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property dbmasteraddress_no() As Integer?
            Get
                Return Me._dbmasteraddress_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule as above: 0 and Nothing both leave Dbmasteraddress unlinked.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("dbmasteraddress_no", value)
                If (Not value.HasValue) Then
                    If (Me._dbmasteraddress_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._dbmasteraddress_no)) Then
                    changed = True
                End If
                If changed Then
                    ' A failed existence check throws DatabaseNotFoundException and leaves the old
                    ' number and cached record untouched.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' Exists receives the Integer? itself. When it returns False, the message
                        ' shows the number, for example "DBMASTERADDRESS #12 Does Not Exist In
                        ' Database [C_Import]".
                        If Not _ddx.Exists(Of Dbmasteraddress)(value) Then Throw New DatabaseNotFoundException(String.Format("DBMASTERADDRESS #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Dbmasteraddress_ = Nothing
                    Me._dbmasteraddress_no = value
                    Me.PropertyHasChanged("dbmasteraddress_no")
                End If
            End Set
        End Property


        Private _Dbmasteraddress_ As Dbmasteraddress = Nothing
        <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)>
        Public Overridable ReadOnly Property Dbmasteraddress_() As Dbmasteraddress
            Get
                If Not Me._dbmasteraddress_no.HasValue Then Return Nothing
                ' Example: dbmasteraddress_no is 12 and nothing is cached. Under __AutoLoad the
                ' first read loads record 12, and later reads return that same instance without
                ' touching the context.
                If Me._Dbmasteraddress_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadDbmasteraddress_(False)
                    Else
                        Throw New Exception("Attempted to access Dbmasteraddress_ before calling loadDbmasteraddress_ [DBMASTERADDRESS]")
                    End If
                End If
                Return Me._Dbmasteraddress_
            End Get
        End Property

        Public ReadOnly Property dbmasteraddress_no_NiceID As String
            Get
                ' Example: 12 gives "12". After dbmasteraddress_no is set to 0, the zero rule
                ' stores Nothing, so this gives Nothing, not "0".
                If Not Me.dbmasteraddress_no.HasValue Then Return Nothing
                Dim id = Me.dbmasteraddress_no
                Return id.ToString
            End Get
        End Property


        Public Function isloadedDbmasteraddress_() As Boolean
            If Me._Dbmasteraddress_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadDbmasteraddress_()
            Me._Dbmasteraddress_ = Nothing
        End Sub

        Public Sub loadDbmasteraddress_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadDbmasteraddress_")
                End If
            End If
            ' An empty number also drops any cached record here. A record left behind after
            ' _FromSQLReader read a NULL into this link is released on the next load call.
            If Not Me._dbmasteraddress_no.HasValue Then Me._Dbmasteraddress_ = Nothing : Return
            If (Not Me._Dbmasteraddress_ Is Nothing) AndAlso Not reload Then
                ' A stale cached Dbmasteraddress is replaced here when its key differs from
                ' dbmasteraddress_no.
                If Me._Dbmasteraddress_ IsNot Nothing AndAlso CType(Me._Dbmasteraddress_, Global.melredor.Customer.Dbmasteraddress).__primarykey <> Me._dbmasteraddress_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                Me._Dbmasteraddress_ = ddx.LoadCached(Of Dbmasteraddress)(Me._dbmasteraddress_no)
            Else
                Me._Dbmasteraddress_ = ddx.Load(Of Dbmasteraddress)(Me._dbmasteraddress_no)
            End If
        End Sub


        ''' <summary>
        ''' Bypasses PropertyModify and the database check. The number comes from Convert.ToInt32 of
        ''' the object's key and throws for keys outside Int32.
        ''' </summary>
        Public Sub setDbmasteraddress_(ByVal ob As Dbmasteraddress)
            Dim changed As Boolean
            If Me.isloadedDbmasteraddress_() Then
                ' If dbmasteraddress_no is empty but a record is still cached, the getter returns
                ' Nothing. Any ob that is not Nothing then counts as a change here.
                If (Me.Dbmasteraddress_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Dbmasteraddress_ = ob
            If ob Is Nothing Then
                Me._dbmasteraddress_no = Nothing
            Else
                If Me._dbmasteraddress_no.HasValue AndAlso Me._dbmasteraddress_no = CType(ob, Global.melredor.Customer.Dbmasteraddress).__primarykey Then
                    changed = False
                Else
                    Me._dbmasteraddress_no = Convert.ToInt32(CType(ob, Global.melredor.Customer.Dbmasteraddress).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("dbmasteraddress_no")
        End Sub


        ''' <summary>
        ''' Nothing means no Employees link. The cached record in _Employees_ is kept separately,
        ''' and the setter clears it on any real change.
        ''' </summary>
        Private _employees_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property employees_no() As Integer?
            Get
                Return Me._employees_no
            End Get
            Set(ByVal value As Integer?)
                ' 0 becomes Nothing, so assigning 0 clears the Employees link without a database
                ' call.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("employees_no", value)
                If (Not value.HasValue) Then
                    If (Me._employees_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._employees_no)) Then
                    changed = True
                End If
                If changed Then
                    ' Employees is checked in the database only when a non-empty number actually
                    ' changes, a context is attached and not loading, and __checkForeignExists is
                    ' set.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' Example: assigning 15 over Nothing while the context is loading stores
                        ' 15 with no query. The same assignment after loading ends runs Exists
                        ' first and throws if record 15 is absent.
                        If Not _ddx.Exists(Of Employees)(value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Employees_ = Nothing
                    Me._employees_no = value
                    Me.PropertyHasChanged("employees_no")
                End If
            End Set
        End Property


        Private _Employees_ As Employees = Nothing
        <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)>
        Public Overridable ReadOnly Property Employees_() As Employees
            Get
                If Not Me._employees_no.HasValue Then Return Nothing
                ' With __AutoLoad off, callers must pair reads with loadEmployees_. Any real
                ' change of employees_no empties the cache again, so the next read throws until
                ' loadEmployees_ runs once more.
                If Me._Employees_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadEmployees_(False)
                    Else
                        Throw New Exception("Attempted to access Employees_ before calling loadEmployees_ [EMPLOYEES]")
                    End If
                End If
                Return Me._Employees_
            End Get
        End Property

        Public ReadOnly Property employees_no_NiceID As String
            Get
                If Not Me.employees_no.HasValue Then Return Nothing
                Dim id = Me.employees_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedEmployees_() As Boolean
            If Me._Employees_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadEmployees_()
            Me._Employees_ = Nothing
        End Sub

        Public Sub loadEmployees_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadEmployees_")
                End If
            End If
            If Not Me._employees_no.HasValue Then Me._Employees_ = Nothing : Return
            If (Not Me._Employees_ Is Nothing) AndAlso Not reload Then
                ' Fetches again when the cached Employees key differs from employees_no, which can
                ' happen after direct field writes.
                If Me._Employees_ IsNot Nothing AndAlso CType(Me._Employees_, Global.melredor.Employee.Employees).__primarykey <> Me._employees_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            ' The optional arguments combine freely. loadEmployees_(True, True) refetches through
            ' LoadCached, loadEmployees_(True) refetches through Load, and loadEmployees_()
            ' fetches only when the cache is empty or stale.
            If cached Then
                Me._Employees_ = ddx.LoadCached(Of Employees)(Me._employees_no)
            Else
                Me._Employees_ = ddx.Load(Of Employees)(Me._employees_no)
            End If
        End Sub

        ''' <summary>
        ''' No existence check and no zero rule apply here. Passing Nothing over an unloaded link
        ''' still reports a change.
        ''' </summary>
        Public Sub setEmployees_(ByVal ob As Employees)
            Dim changed As Boolean
            If Me.isloadedEmployees_() Then
                If (Me.Employees_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Employees_ = ob
            If ob Is Nothing Then
                Me._employees_no = Nothing
            Else
                ' Example: employees_no is Nothing and no record is cached. Passing record E with
                ' key 20 keeps the guess True, and the HasValue test fails, so 20 is stored and
                ' employees_no is notified.
                If Me._employees_no.HasValue AndAlso Me._employees_no = CType(ob, Global.melredor.Employee.Employees).__primarykey Then
                    changed = False
                Else
                    Me._employees_no = Convert.ToInt32(CType(ob, Global.melredor.Employee.Employees).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("employees_no")
        End Sub


        ''' <summary>
        ''' The setter and setGldetail_ keep this number and the cache field below in step. The bulk
        ''' loaders change only the number, so after a bulk load the two can disagree.
        ''' </summary>
        Private _gldetail_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property gldetail_no() As Integer?
            Get
                Return Me._gldetail_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: 0 means no Gldetail link and reaches PropertyModify as Nothing.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                ' PropertyModify may replace the value. The change test, the existence check and
                ' the stored number all use its result, never the caller's original value.
                value = PropertyModify("gldetail_no", value)
                If (Not value.HasValue) Then
                    If (Me._gldetail_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._gldetail_no)) Then
                    changed = True
                End If
                If changed Then
                    ' Checks that the Gldetail row exists before changing anything, but only
                    ' outside loading and with __checkForeignExists set.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' Example: assigning 30 with __checkForeignExists set and no Gldetail 30
                        ' in the database throws DatabaseNotFoundException. gldetail_no, Gldetail_
                        ' and the change state keep their earlier values.
                        If Not _ddx.Exists(Of Gldetail)(value) Then Throw New DatabaseNotFoundException(String.Format("GLDETAIL #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Gldetail_ = Nothing
                    Me._gldetail_no = value
                    Me.PropertyHasChanged("gldetail_no")
                End If
            End Set
        End Property


        Private _Gldetail_ As Gldetail = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnore()>
        Public Overridable ReadOnly Property Gldetail_() As Gldetail
            Get
                If Not Me._gldetail_no.HasValue Then Return Nothing
                If Me._Gldetail_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadGldetail_(False)
                    Else
                        Throw New Exception("Attempted to access Gldetail_ before calling loadGldetail_ [GLDETAIL]")
                    End If
                End If
                Return Me._Gldetail_
            End Get
        End Property

        Public ReadOnly Property gldetail_no_NiceID As String
            Get
                If Not Me.gldetail_no.HasValue Then Return Nothing
                Dim id = Me.gldetail_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedGldetail_() As Boolean
            If Me._Gldetail_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadGldetail_()
            ' Only the cache is dropped. The next read then refreshes the record, while
            ' gldetail_no and the change state stay as they are.
            Me._Gldetail_ = Nothing
        End Sub

        Public Sub loadGldetail_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadGldetail_")
                End If
            End If
            If Not Me._gldetail_no.HasValue Then Me._Gldetail_ = Nothing : Return
            If (Not Me._Gldetail_ Is Nothing) AndAlso Not reload Then
                ' A cached Gldetail with a different key from gldetail_no is reloaded, even
                ' without reload.
                If Me._Gldetail_ IsNot Nothing AndAlso CType(Me._Gldetail_, Global.melredor.GL.Gldetail).__primarykey <> Me._gldetail_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                ' Example: gldetail_no is 30 and record 25 is cached from an earlier state.
                ' loadGldetail_() sees key 25 differ from 30 and replaces the cache through Load.
                Me._Gldetail_ = ddx.LoadCached(Of Gldetail)(Me._gldetail_no)
            Else
                Me._Gldetail_ = ddx.Load(Of Gldetail)(Me._gldetail_no)
            End If
        End Sub

        ''' <summary>
        ''' Takes gldetail_no from the object's key without PropertyModify or an existence check.
        ''' Equal keys report no change.
        ''' </summary>
        Public Sub setGldetail_(ByVal ob As Gldetail)
            Dim changed As Boolean
            If Me.isloadedGldetail_() Then
                If (Me.Gldetail_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Gldetail_ = ob
            If ob Is Nothing Then
                Me._gldetail_no = Nothing
            Else
                ' The key test needs gldetail_no to hold a value. While it is Nothing, any passed
                ' record goes to the Else branch and is reported as a change.
                If Me._gldetail_no.HasValue AndAlso Me._gldetail_no = CType(ob, Global.melredor.GL.Gldetail).__primarykey Then
                    changed = False
                Else
                    Me._gldetail_no = Convert.ToInt32(CType(ob, Global.melredor.GL.Gldetail).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("gldetail_no")
        End Sub


        ''' <summary>
        ''' Glaccount_ is never written by DataContract or Json.NET, so a row read back from those
        ''' forms holds only this number. Nothing means no Glaccount link.
        ''' </summary>
        Private _glaccount_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property glaccount_no() As Integer?
            Get
                Return Me._glaccount_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: assigning 0 clears the Glaccount link.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("glaccount_no", value)
                If (Not value.HasValue) Then
                    If (Me._glaccount_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._glaccount_no)) Then
                    changed = True
                End If
                If changed Then
                    ' The Glaccount row must exist when a non-empty number changes under a
                    ' non-loading context with __checkForeignExists set. Otherwise this throws
                    ' before any state moves.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Glaccount)(value) Then Throw New DatabaseNotFoundException(String.Format("GLACCOUNT #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Glaccount_ = Nothing
                    Me._glaccount_no = value
                    Me.PropertyHasChanged("glaccount_no")
                End If
            End Set
        End Property


        Private _Glaccount_ As Glaccount = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnore()>
        Public Overridable ReadOnly Property Glaccount_() As Glaccount
            Get
                ' The empty test reads the field, not the glaccount_no property. An override of
                ' the property therefore does not change what this getter treats as empty,
                ' although glaccount_no_NiceID does follow the override.
                If Not Me._glaccount_no.HasValue Then Return Nothing
                If Me._Glaccount_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadGlaccount_(False)
                    Else
                        Throw New Exception("Attempted to access Glaccount_ before calling loadGlaccount_ [GLACCOUNT]")
                    End If
                End If
                Return Me._Glaccount_
            End Get
        End Property

        Public ReadOnly Property glaccount_no_NiceID As String
            Get
                If Not Me.glaccount_no.HasValue Then Return Nothing
                Dim id = Me.glaccount_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedGlaccount_() As Boolean
            ' Example: after setGlaccount_ with a record this is True. After glaccount_no is
            ' assigned a different number it is False, because the setter emptied the cache.
            If Me._Glaccount_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadGlaccount_()
            Me._Glaccount_ = Nothing
        End Sub

        Public Sub loadGlaccount_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadGlaccount_")
                End If
            End If
            ' This test runs before the cache test, so even loadGlaccount_(True) makes no call to
            ' the context for an empty link.
            If Not Me._glaccount_no.HasValue Then Me._Glaccount_ = Nothing : Return
            If (Not Me._Glaccount_ Is Nothing) AndAlso Not reload Then
                ' A key mismatch between the cached Glaccount and glaccount_no forces a fetch.
                If Me._Glaccount_ IsNot Nothing AndAlso CType(Me._Glaccount_, Global.melredor.GL.Glaccount).__primarykey <> Me._glaccount_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                Me._Glaccount_ = ddx.LoadCached(Of Glaccount)(Me._glaccount_no)
            Else
                Me._Glaccount_ = ddx.Load(Of Glaccount)(Me._glaccount_no)
            End If
        End Sub

        ''' <summary>
        ''' No database check here. The passed object is cached even when its key matches and no
        ''' change is reported.
        ''' </summary>
        Public Sub setGlaccount_(ByVal ob As Glaccount)
            Dim changed As Boolean
            If Me.isloadedGlaccount_() Then
                If (Me.Glaccount_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            ' Caching happens before the key test, so the passed instance is swapped in even in
            ' the no-change case. A caller still holding the earlier Glaccount_ instance has a
            ' reference that this row no longer returns.
            Me._Glaccount_ = ob
            If ob Is Nothing Then
                Me._glaccount_no = Nothing
            Else
                If Me._glaccount_no.HasValue AndAlso Me._glaccount_no = CType(ob, Global.melredor.GL.Glaccount).__primarykey Then
                    changed = False
                Else
                    Me._glaccount_no = Convert.ToInt32(CType(ob, Global.melredor.GL.Glaccount).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("glaccount_no")
        End Sub


        ''' <summary>
        ''' Nothing means no link to a Stgroups record. The cached record is held in _Stgroup_.
        ''' </summary>
        Private _stgroup_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property stgroup_no() As Integer?
            Get
                Return Me._stgroup_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: 0 leaves Stgroup_ unlinked.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("stgroup_no", value)
                If (Not value.HasValue) Then
                    If (Me._stgroup_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._stgroup_no)) Then
                    changed = True
                End If
                If changed Then
                    ' The Stgroups existence check follows the same conditions as
                    ' dbcontactdetail_no, and a failure leaves the old link intact.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Stgroups)(value) Then Throw New DatabaseNotFoundException(String.Format("STGROUPS #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Stgroup_ = Nothing
                    Me._stgroup_no = value
                    Me.PropertyHasChanged("stgroup_no")
                End If
            End Set
        End Property

        Private _Stgroup_ As Stgroups = Nothing
        <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)>
        Public Overridable ReadOnly Property Stgroup_() As Stgroups
            Get
                ' Example: with stgroup_no Nothing, the getter returns Nothing at once, even with
                ' __AutoLoad off and no context attached.
                If Not Me._stgroup_no.HasValue Then Return Nothing
                If Me._Stgroup_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadStgroup_(False)
                    Else
                        Throw New Exception("Attempted to access Stgroup_ before calling loadStgroup_ [STGROUPS]")
                    End If
                End If
                Return Me._Stgroup_
            End Get
        End Property

        Public ReadOnly Property stgroup_no_NiceID As String
            Get
                If Not Me.stgroup_no.HasValue Then Return Nothing
                Dim id = Me.stgroup_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedStgroup_() As Boolean
            If Me._Stgroup_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadStgroup_()
            Me._Stgroup_ = Nothing
        End Sub

        Public Sub loadStgroup_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            ' With __AutoLoad on and no context, a direct call to loadStgroup_ silently does
            ' nothing. isloadedStgroup_ afterwards shows whether anything was fetched.
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadStgroup_")
                End If
            End If
            If Not Me._stgroup_no.HasValue Then Me._Stgroup_ = Nothing : Return
            If (Not Me._Stgroup_ Is Nothing) AndAlso Not reload Then
                ' Reloads when the cached Stgroups key no longer equals stgroup_no.
                If Me._Stgroup_ IsNot Nothing AndAlso CType(Me._Stgroup_, Global.melredor.Stock.Stgroups).__primarykey <> Me._stgroup_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                Me._Stgroup_ = ddx.LoadCached(Of Stgroups)(Me._stgroup_no)
            Else
                Me._Stgroup_ = ddx.Load(Of Stgroups)(Me._stgroup_no)
            End If
        End Sub

        ''' <summary>
        ''' Skips PropertyModify, the zero rule and the existence check. A key outside Int32 throws
        ''' from Convert.ToInt32.
        ''' </summary>
        Public Sub setStgroup_(ByVal ob As Stgroups)
            Dim changed As Boolean
            If Me.isloadedStgroup_() Then
                If (Me.Stgroup_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Stgroup_ = ob
            If ob Is Nothing Then
                Me._stgroup_no = Nothing
            Else
                ' Example: stgroup_no is 8 and record G with key 8 is cached. Passing G again
                ' yields no change from the instance test or from this key test, so only the cache
                ' assignment happens, to the same instance.
                If Me._stgroup_no.HasValue AndAlso Me._stgroup_no = CType(ob, Global.melredor.Stock.Stgroups).__primarykey Then
                    changed = False
                Else
                    Me._stgroup_no = Convert.ToInt32(CType(ob, Global.melredor.Stock.Stgroups).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("stgroup_no")
        End Sub


        ''' <summary>
        ''' Nothing means no Stmaster link. Negative numbers pass the zero rule and are checked and
        ''' stored like positive ones.
        ''' </summary>
        Private _stmaster_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property stmaster_no() As Integer?
            Get
                Return Me._stmaster_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: 0 and Nothing both mean no Stmaster link.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                ' The steps run in the same order as in dbcontactdetail_no: zero rule,
                ' PropertyModify, compare, existence check, cache clear, store, notify. Reordering
                ' them would change what PropertyModify sees or what survives a failed check.
                value = PropertyModify("stmaster_no", value)

                If (Not value.HasValue) Then
                    If (Me._stmaster_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._stmaster_no)) Then
                    changed = True
                End If
                If changed Then
                    ' AndAlso stops at the Nothing test on _ddx, so a detached row never reads
                    ' _ddx._loading. The inner And evaluates both of its operands.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' Queried only for a real change to a number, outside loading, with
                        ' __checkForeignExists on.
                        If Not _ddx.Exists(Of Stmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("STMASTER #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Stmaster_ = Nothing
                    Me._stmaster_no = value
                    Me.PropertyHasChanged("stmaster_no")
                End If
            End Set
        End Property


        Private _Stmaster_ As Stmaster = Nothing
        <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)>
        Public Overridable ReadOnly Property Stmaster_() As Stmaster
            Get
                If Not Me._stmaster_no.HasValue Then Return Nothing
                If Me._Stmaster_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadStmaster_(False)
                    Else
                        Throw New Exception("Attempted to access Stmaster_ before calling loadStmaster_ [STMASTER]")
                    End If
                End If
                Return Me._Stmaster_
            End Get
        End Property

        Public ReadOnly Property stmaster_no_NiceID As String
            Get
                If Not Me.stmaster_no.HasValue Then Return Nothing
                Dim id = Me.stmaster_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedStmaster_() As Boolean
            If Me._Stmaster_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadStmaster_()
            Me._Stmaster_ = Nothing
        End Sub

        Public Sub loadStmaster_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadStmaster_")
                End If
            End If
            If Not Me._stmaster_no.HasValue Then Me._Stmaster_ = Nothing : Return
            If (Not Me._Stmaster_ Is Nothing) AndAlso Not reload Then
                ' A stale cached Stmaster, whose key differs from stmaster_no, is fetched again
                ' here.
                If Me._Stmaster_ IsNot Nothing AndAlso CType(Me._Stmaster_, Global.melredor.Stock.Stmaster).__primarykey <> Me._stmaster_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                ' Example: loadStmaster_(False, True) with nothing cached asks LoadCached for
                ' stmaster_no. If that returns Nothing, the cache stays empty and
                ' isloadedStmaster_ stays False.
                Me._Stmaster_ = ddx.LoadCached(Of Stmaster)(Me._stmaster_no)
            Else
                Me._Stmaster_ = ddx.Load(Of Stmaster)(Me._stmaster_no)
            End If
        End Sub

        ''' <summary>
        ''' Direct link without an existence check. Equal keys report no change, even when the
        ''' instance differs.
        ''' </summary>
        Public Sub setStmaster_(ByVal ob As Stmaster)
            Dim changed As Boolean
            If Me.isloadedStmaster_() Then
                If (Me.Stmaster_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Stmaster_ = ob
            If ob Is Nothing Then
                Me._stmaster_no = Nothing
            Else
                If Me._stmaster_no.HasValue AndAlso Me._stmaster_no = CType(ob, Global.melredor.Stock.Stmaster).__primarykey Then
                    changed = False
                Else
                    ' Example: with stmaster_no Nothing, passing a record with key 11 stores 11
                    ' and notifies. Assigning 11 to stmaster_no instead would also query Exists
                    ' when checks are on.
                    Me._stmaster_no = Convert.ToInt32(CType(ob, Global.melredor.Stock.Stmaster).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("stmaster_no")
        End Sub


        Private _crmaster_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property crmaster_no() As Integer?
            Get
                Return Me._crmaster_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: 0 clears the Crmaster link before PropertyModify runs.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                ' Example: if PropertyModify maps 5 to 6, assigning 5 over a stored 6 is no
                ' change, so nothing is checked, cleared or notified.
                value = PropertyModify("crmaster_no", value)
                If (Not value.HasValue) Then
                    If (Me._crmaster_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._crmaster_no)) Then
                    changed = True
                End If
                If changed Then
                    ' A missing Crmaster row throws DatabaseNotFoundException before the field or
                    ' cache changes.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Crmaster)(value) Then Throw New DatabaseNotFoundException(String.Format("CRMASTER #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Crmaster_ = Nothing
                    Me._crmaster_no = value
                    Me.PropertyHasChanged("crmaster_no")
                End If
            End Set
        End Property


        Private _Crmaster_ As Crmaster = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnore()>
        Public Overridable ReadOnly Property Crmaster_() As Crmaster
            Get
                If Not Me._crmaster_no.HasValue Then Return Nothing
                If Me._Crmaster_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadCrmaster_(False)
                    Else
                        Throw New Exception("Attempted to access Crmaster_ before calling loadCrmaster_ [CRMASTER]")
                    End If
                End If
                Return Me._Crmaster_
            End Get
        End Property

        Public ReadOnly Property crmaster_no_NiceID As String
            Get
                ' Returns Nothing both for a link that was never assigned and for one set to 0
                ' through the setter. A 0 written by a bulk loader shows as "0" instead.
                If Not Me.crmaster_no.HasValue Then Return Nothing
                Dim id = Me.crmaster_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedCrmaster_() As Boolean
            If Me._Crmaster_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadCrmaster_()
            Me._Crmaster_ = Nothing
        End Sub

        Public Sub loadCrmaster_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadCrmaster_")
                End If
            End If
            If Not Me._crmaster_no.HasValue Then Me._Crmaster_ = Nothing : Return
            If (Not Me._Crmaster_ Is Nothing) AndAlso Not reload Then
                ' Refetches when the cached Crmaster key differs from crmaster_no.
                If Me._Crmaster_ IsNot Nothing AndAlso CType(Me._Crmaster_, Global.melredor.Supplier.Crmaster).__primarykey <> Me._crmaster_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                Me._Crmaster_ = ddx.LoadCached(Of Crmaster)(Me._crmaster_no)
            Else
                Me._Crmaster_ = ddx.Load(Of Crmaster)(Me._crmaster_no)
            End If
        End Sub

        ''' <summary>
        ''' No PropertyModify, zero rule or database check. The passed object replaces the cached
        ''' one in every case.
        ''' </summary>
        Public Sub setCrmaster_(ByVal ob As Crmaster)
            Dim changed As Boolean
            If Me.isloadedCrmaster_() Then
                If (Me.Crmaster_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Crmaster_ = ob
            If ob Is Nothing Then
                Me._crmaster_no = Nothing
            Else
                ' Example: crmaster_no is 0 after _FromSQLReader, and a record whose key compares
                ' equal to 0 is passed. HasValue is True and the keys match, so no change is
                ' reported.
                If Me._crmaster_no.HasValue AndAlso Me._crmaster_no = CType(ob, Global.melredor.Supplier.Crmaster).__primarykey Then
                    changed = False
                Else
                    Me._crmaster_no = Convert.ToInt32(CType(ob, Global.melredor.Supplier.Crmaster).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("crmaster_no")
        End Sub


        Private _crmasteraddress_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property crmasteraddress_no() As Integer?
            Get
                Return Me._crmasteraddress_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: 0 leaves Crmasteraddress unlinked.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False

                ' This runs after the zero rule. If PropertyModify returns its input, assigning 0
                ' over an empty link leaves value Nothing and changed False, and the setter has no
                ' effect.
                value = PropertyModify("crmasteraddress_no", value)

                If (Not value.HasValue) Then
                    If (Me._crmasteraddress_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._crmasteraddress_no)) Then
                    changed = True
                End If

                If changed Then
                    ' The existence query is skipped while the context is loading, when
                    ' __checkForeignExists is off, or when no context is attached.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Crmasteraddress)(value) Then Throw New DatabaseNotFoundException(String.Format("CRMASTERADDRESS #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Crmasteraddress_ = Nothing

                    Me._crmasteraddress_no = value
                    Me.PropertyHasChanged("crmasteraddress_no")
                End If
            End Set
        End Property


        Private _Crmasteraddress_ As Crmasteraddress = Nothing
        <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)>
        Public Overridable ReadOnly Property Crmasteraddress_() As Crmasteraddress
            Get
                If Not Me._crmasteraddress_no.HasValue Then Return Nothing
                If Me._Crmasteraddress_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadCrmasteraddress_(False)
                    Else
                        Throw New Exception("Attempted to access Crmasteraddress_ before calling loadCrmasteraddress_ [CRMASTERADDRESS]")
                    End If
                End If
                Return Me._Crmasteraddress_
            End Get
        End Property

        Public ReadOnly Property crmasteraddress_no_NiceID As String
            Get
                If Not Me.crmasteraddress_no.HasValue Then Return Nothing
                Dim id = Me.crmasteraddress_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedCrmasteraddress_() As Boolean
            ' True means a record object is held, not that it matches crmasteraddress_no. After a
            ' bulk load this can be True while the keys differ.
            If Me._Crmasteraddress_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadCrmasteraddress_()
            Me._Crmasteraddress_ = Nothing
        End Sub

        Public Sub loadCrmasteraddress_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadCrmasteraddress_")
                End If
            End If
            If Not Me._crmasteraddress_no.HasValue Then Me._Crmasteraddress_ = Nothing : Return
            If (Not Me._Crmasteraddress_ Is Nothing) AndAlso Not reload Then
                ' A cached Crmasteraddress whose key differs from crmasteraddress_no is reloaded,
                ' even without reload.
                If Me._Crmasteraddress_ IsNot Nothing AndAlso CType(Me._Crmasteraddress_, Global.melredor.Supplier.Crmasteraddress).__primarykey <> Me._crmasteraddress_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                Me._Crmasteraddress_ = ddx.LoadCached(Of Crmasteraddress)(Me._crmasteraddress_no)
            Else
                Me._Crmasteraddress_ = ddx.Load(Of Crmasteraddress)(Me._crmasteraddress_no)
            End If
        End Sub

        ''' <summary>
        ''' Takes the number from the object's key without any existence check. Equal keys report no
        ''' change.
        ''' </summary>
        Public Sub setCrmasteraddress_(ByVal ob As Crmasteraddress)
            Dim changed As Boolean
            If Me.isloadedCrmasteraddress_() Then
                If (Me.Crmasteraddress_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Crmasteraddress_ = ob
            If ob Is Nothing Then
                Me._crmasteraddress_no = Nothing
            Else
                If Me._crmasteraddress_no.HasValue AndAlso Me._crmasteraddress_no = CType(ob, Global.melredor.Supplier.Crmasteraddress).__primarykey Then
                    changed = False
                Else
                    Me._crmasteraddress_no = Convert.ToInt32(CType(ob, Global.melredor.Supplier.Crmasteraddress).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("crmasteraddress_no")
        End Sub


        Private _crcontactdetail_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property crcontactdetail_no() As Integer?
            Get
                Return Me._crcontactdetail_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: assigning 0 clears the Crcontactdetail link.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("crcontactdetail_no", value)
                If (Not value.HasValue) Then
                    If (Me._crcontactdetail_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._crcontactdetail_no)) Then
                    changed = True
                End If
                If changed Then
                    ' Crcontactdetail is checked only when a non-empty number changes under a
                    ' non-loading context with __checkForeignExists set.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' The check runs after PropertyModify, so it queries the number that would
                        ' be stored, not the one the caller passed.
                        If Not _ddx.Exists(Of Crcontactdetail)(value) Then Throw New DatabaseNotFoundException(String.Format("CRCONTACTDETAIL #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Crcontactdetail_ = Nothing
                    Me._crcontactdetail_no = value
                    Me.PropertyHasChanged("crcontactdetail_no")
                End If
            End Set
        End Property


        Private _Crcontactdetail_ As Crcontactdetail = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnore()>
        Public Overridable ReadOnly Property Crcontactdetail_() As Crcontactdetail
            Get
                If Not Me._crcontactdetail_no.HasValue Then Return Nothing
                If Me._Crcontactdetail_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadCrcontactdetail_(False)
                    Else
                        Throw New Exception("Attempted to access Crcontactdetail_ before calling loadCrcontactdetail_ [CRCONTACTDETAIL]")
                    End If
                End If
                Return Me._Crcontactdetail_
            End Get
        End Property

        Public ReadOnly Property crcontactdetail_no_NiceID As String
            Get
                If Not Me.crcontactdetail_no.HasValue Then Return Nothing
                Dim id = Me.crcontactdetail_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedCrcontactdetail_() As Boolean
            If Me._Crcontactdetail_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadCrcontactdetail_()
            ' Dropping the cache does not notify. Code showing Crcontactdetail_ has to read it
            ' again, and that read loads only under __AutoLoad.
            Me._Crcontactdetail_ = Nothing
        End Sub

        Public Sub loadCrcontactdetail_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadCrcontactdetail_")
                End If
            End If
            If Not Me._crcontactdetail_no.HasValue Then Me._Crcontactdetail_ = Nothing : Return
            If (Not Me._Crcontactdetail_ Is Nothing) AndAlso Not reload Then
                ' A key mismatch with the cached Crcontactdetail forces a fresh fetch.
                If Me._Crcontactdetail_ IsNot Nothing AndAlso CType(Me._Crcontactdetail_, Global.melredor.Supplier.Crcontactdetail).__primarykey <> Me._crcontactdetail_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                Me._Crcontactdetail_ = ddx.LoadCached(Of Crcontactdetail)(Me._crcontactdetail_no)
            Else
                Me._Crcontactdetail_ = ddx.Load(Of Crcontactdetail)(Me._crcontactdetail_no)
            End If
        End Sub

        ''' <summary>
        ''' Bypasses PropertyModify and the existence check. Passing Nothing clears
        ''' crcontactdetail_no.
        ''' </summary>
        Public Sub setCrcontactdetail_(ByVal ob As Crcontactdetail)
            Dim changed As Boolean
            If Me.isloadedCrcontactdetail_() Then
                If (Me.Crcontactdetail_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Crcontactdetail_ = ob
            If ob Is Nothing Then
                ' Example: crcontactdetail_no is 6 and record 6 is cached. Passing Nothing sets
                ' changed True above, empties the cache and the number here, and notifies
                ' crcontactdetail_no.
                Me._crcontactdetail_no = Nothing
            Else
                If Me._crcontactdetail_no.HasValue AndAlso Me._crcontactdetail_no = CType(ob, Global.melredor.Supplier.Crcontactdetail).__primarykey Then
                    changed = False
                Else
                    Me._crcontactdetail_no = Convert.ToInt32(CType(ob, Global.melredor.Supplier.Crcontactdetail).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("crcontactdetail_no")
        End Sub


        ''' <summary>
        ''' Only this number is a DataMember. A row read back from DataContract or JSON carries the
        ''' number and starts with an empty Inv_Invoice_ cache.
        ''' </summary>
        Private _inv_invoice_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property inv_invoice_no() As Integer?
            Get
                Return Me._inv_invoice_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: 0 means no Inv_Invoice link.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("inv_invoice_no", value)
                If (Not value.HasValue) Then
                    If (Me._inv_invoice_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._inv_invoice_no)) Then
                    changed = True
                End If
                If changed Then
                    ' A failed Inv_Invoice existence check throws before any state changes.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' Example: assigning 40 while _ddx._loading is set skips this query, so a
                        ' row filled during loading can hold a number with no matching
                        ' Inv_Invoice.
                        If Not _ddx.Exists(Of Inv_Invoice)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Inv_Invoice_ = Nothing
                    Me._inv_invoice_no = value
                    Me.PropertyHasChanged("inv_invoice_no")
                End If
            End Set
        End Property


        Private _Inv_Invoice_ As Inv_Invoice = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnore()>
        Public Overridable ReadOnly Property Inv_Invoice_() As Inv_Invoice
            Get
                If Not Me._inv_invoice_no.HasValue Then Return Nothing
                If Me._Inv_Invoice_ Is Nothing Then
                    If Me.__AutoLoad Then
                        ' Example: with __AutoLoad on, inv_invoice_no 40 and a context whose Load
                        ' returns record 40, the first read stores and returns that record. A
                        ' second read returns the same instance without calling the context.
                        Me.loadInv_Invoice_(False)
                    Else
                        Throw New Exception("Attempted to access Inv_Invoice_ before calling loadInv_Invoice_ [INV_INVOICE]")
                    End If
                End If
                Return Me._Inv_Invoice_
            End Get
        End Property

        Public ReadOnly Property inv_invoice_no_NiceID As String
            Get
                If Not Me.inv_invoice_no.HasValue Then Return Nothing
                Dim id = Me.inv_invoice_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedInv_Invoice_() As Boolean
            If Me._Inv_Invoice_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadInv_Invoice_()
            Me._Inv_Invoice_ = Nothing
        End Sub

        Public Sub loadInv_Invoice_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadInv_Invoice_")
                End If
            End If
            If Not Me._inv_invoice_no.HasValue Then Me._Inv_Invoice_ = Nothing : Return
            If (Not Me._Inv_Invoice_ Is Nothing) AndAlso Not reload Then
                ' Reloads when the cached Inv_Invoice key no longer matches inv_invoice_no.
                If Me._Inv_Invoice_ IsNot Nothing AndAlso CType(Me._Inv_Invoice_, Global.melredor.Invoice.Inv_Invoice).__primarykey <> Me._inv_invoice_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                Me._Inv_Invoice_ = ddx.LoadCached(Of Inv_Invoice)(Me._inv_invoice_no)
            Else
                Me._Inv_Invoice_ = ddx.Load(Of Inv_Invoice)(Me._inv_invoice_no)
            End If
        End Sub

        ''' <summary>
        ''' No existence check or zero rule. Equal keys report no change, even for a new instance.
        ''' </summary>
        Public Sub setInv_Invoice_(ByVal ob As Inv_Invoice)
            Dim changed As Boolean
            If Me.isloadedInv_Invoice_() Then
                ' Example: passing Nothing while record 40 is cached sets changed True here,
                ' because the getter returns the cached record, which is not Nothing.
                If (Me.Inv_Invoice_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Inv_Invoice_ = ob
            If ob Is Nothing Then
                Me._inv_invoice_no = Nothing
            Else
                If Me._inv_invoice_no.HasValue AndAlso Me._inv_invoice_no = CType(ob, Global.melredor.Invoice.Inv_Invoice).__primarykey Then
                    changed = False
                Else
                    Me._inv_invoice_no = Convert.ToInt32(CType(ob, Global.melredor.Invoice.Inv_Invoice).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("inv_invoice_no")
        End Sub


        ''' <summary>
        ''' _ToDictionary writes this number even when it is Nothing, so its key is always present
        ''' in that output.
        ''' </summary>
        Private _inv_invoice_detail_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property inv_invoice_detail_no() As Integer?
            Get
                Return Me._inv_invoice_detail_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: 0 leaves Inv_Invoice_Detail unlinked.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False

                ' Example: if PropertyModify returns its input, assigning 0 over a stored 50
                ' becomes Nothing, which differs from 50. The query is skipped because value is
                ' empty, and the cache is emptied, Nothing stored and the change notified.
                value = PropertyModify("inv_invoice_detail_no", value)

                If (Not value.HasValue) Then
                    If (Me._inv_invoice_detail_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._inv_invoice_detail_no)) Then
                    changed = True
                End If

                If changed Then

                    ' Queried only for a real change to a number, outside loading, with
                    ' __checkForeignExists on.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Inv_Invoice_Detail)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_INVOICE_DETAIL #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Inv_Invoice_Detail_ = Nothing

                    Me._inv_invoice_detail_no = value
                    Me.PropertyHasChanged("inv_invoice_detail_no")

                End If


            End Set
        End Property


        Private _Inv_Invoice_Detail_ As Inv_Invoice_Detail = Nothing
        <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)>
        Public Overridable ReadOnly Property Inv_Invoice_Detail_() As Inv_Invoice_Detail
            Get
                If Not Me._inv_invoice_detail_no.HasValue Then Return Nothing
                ' With __AutoLoad off, this throws for every read of a linked record that is not
                ' loaded. That includes the first read after any real change to
                ' inv_invoice_detail_no, since the change empties the cache.
                If Me._Inv_Invoice_Detail_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadInv_Invoice_Detail_(False)
                    Else
                        Throw New Exception("Attempted to access Inv_Invoice_Detail_ before calling loadInv_Invoice_Detail_ [INV_INVOICE_DETAIL]")
                    End If
                End If
                Return Me._Inv_Invoice_Detail_
            End Get
        End Property

        Public ReadOnly Property inv_invoice_detail_no_NiceID As String
            Get
                If Not Me.inv_invoice_detail_no.HasValue Then Return Nothing
                Dim id = Me.inv_invoice_detail_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedInv_Invoice_Detail_() As Boolean
            If Me._Inv_Invoice_Detail_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadInv_Invoice_Detail_()
            Me._Inv_Invoice_Detail_ = Nothing
        End Sub

        Public Sub loadInv_Invoice_Detail_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadInv_Invoice_Detail_")
                End If
            End If
            ' Example: inv_invoice_detail_no is Nothing and record 50 is still cached after a bulk
            ' load. With a context attached, a load call drops record 50 here and returns without
            ' a query.
            If Not Me._inv_invoice_detail_no.HasValue Then Me._Inv_Invoice_Detail_ = Nothing : Return
            If (Not Me._Inv_Invoice_Detail_ Is Nothing) AndAlso Not reload Then
                ' A stale cached Inv_Invoice_Detail is fetched again when its key differs from
                ' inv_invoice_detail_no.
                If Me._Inv_Invoice_Detail_ IsNot Nothing AndAlso CType(Me._Inv_Invoice_Detail_, Global.melredor.Invoice.Inv_Invoice_Detail).__primarykey <> Me._inv_invoice_detail_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                Me._Inv_Invoice_Detail_ = ddx.LoadCached(Of Inv_Invoice_Detail)(Me._inv_invoice_detail_no)
            Else
                Me._Inv_Invoice_Detail_ = ddx.Load(Of Inv_Invoice_Detail)(Me._inv_invoice_detail_no)
            End If
        End Sub

        ''' <summary>
        ''' Takes inv_invoice_detail_no from the object's key without PropertyModify or a database
        ''' check.
        ''' </summary>
        Public Sub setInv_Invoice_Detail_(ByVal ob As Inv_Invoice_Detail)
            Dim changed As Boolean
            If Me.isloadedInv_Invoice_Detail_() Then
                If (Me.Inv_Invoice_Detail_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Inv_Invoice_Detail_ = ob
            If ob Is Nothing Then
                Me._inv_invoice_detail_no = Nothing
            Else
                ' Example: inv_invoice_detail_no is 50, nothing is cached, and a record with key
                ' 51 is passed. The guess is a change, the key test fails, so 51 is stored and
                ' notified.
                If Me._inv_invoice_detail_no.HasValue AndAlso Me._inv_invoice_detail_no = CType(ob, Global.melredor.Invoice.Inv_Invoice_Detail).__primarykey Then
                    changed = False
                Else
                    Me._inv_invoice_detail_no = Convert.ToInt32(CType(ob, Global.melredor.Invoice.Inv_Invoice_Detail).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("inv_invoice_detail_no")
        End Sub


        ''' <summary>
        ''' Nothing means no Dbdetail link. Unlike importno and prikey, a DBNull from the bulk
        ''' loaders becomes Nothing here, not 0.
        ''' </summary>
        Private _dbdetail_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property dbdetail_no() As Integer?
            Get
                Return Me._dbdetail_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: 0 clears the Dbdetail link.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("dbdetail_no", value)
                If (Not value.HasValue) Then
                    If (Me._dbdetail_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._dbdetail_no)) Then
                    changed = True
                End If
                If changed Then
                    ' A missing Dbdetail row throws DatabaseNotFoundException before the field or
                    ' cache changes.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' Example: with a context attached, not loading and checks on, assigning
                        ' 70 calls Exists(Of Dbdetail) once with 70. Assigning 70 again is no
                        ' change and makes no call.
                        If Not _ddx.Exists(Of Dbdetail)(value) Then Throw New DatabaseNotFoundException(String.Format("DBDETAIL #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Dbdetail_ = Nothing
                    Me._dbdetail_no = value
                    Me.PropertyHasChanged("dbdetail_no")
                End If
            End Set
        End Property


        Private _Dbdetail_ As Dbdetail = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnore()>
        Public Overridable ReadOnly Property Dbdetail_() As Dbdetail
            Get
                If Not Me._dbdetail_no.HasValue Then Return Nothing
                If Me._Dbdetail_ Is Nothing Then
                    If Me.__AutoLoad Then
                        ' Example: with __AutoLoad on and _ddx Nothing, loadDbdetail_ returns at
                        ' once and the cache stays empty. The getter then returns Nothing even
                        ' though dbdetail_no is 70.
                        Me.loadDbdetail_(False)
                    Else
                        Throw New Exception("Attempted to access Dbdetail_ before calling loadDbdetail_ [DBDETAIL]")
                    End If
                End If
                Return Me._Dbdetail_
            End Get
        End Property

        Public ReadOnly Property dbdetail_no_NiceID As String
            Get
                If Not Me.dbdetail_no.HasValue Then Return Nothing
                Dim id = Me.dbdetail_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedDbdetail_() As Boolean
            If Me._Dbdetail_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadDbdetail_()
            Me._Dbdetail_ = Nothing
        End Sub

        Public Sub loadDbdetail_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            ' Without __AutoLoad, a row with no context throws here on every call, whether or not
            ' dbdetail_no is set.
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadDbdetail_")
                End If
            End If
            If Not Me._dbdetail_no.HasValue Then Me._Dbdetail_ = Nothing : Return
            If (Not Me._Dbdetail_ Is Nothing) AndAlso Not reload Then
                ' Refetches when the cached Dbdetail key differs from dbdetail_no.
                If Me._Dbdetail_ IsNot Nothing AndAlso CType(Me._Dbdetail_, Global.melredor.Customer.Dbdetail).__primarykey <> Me._dbdetail_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                Me._Dbdetail_ = ddx.LoadCached(Of Dbdetail)(Me._dbdetail_no)
            Else
                Me._Dbdetail_ = ddx.Load(Of Dbdetail)(Me._dbdetail_no)
            End If
        End Sub

        ''' <summary>
        ''' No existence check. Passing Nothing over an unloaded link still reports a change.
        ''' </summary>
        Public Sub setDbdetail_(ByVal ob As Dbdetail)
            Dim changed As Boolean
            If Me.isloadedDbdetail_() Then
                If (Me.Dbdetail_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Dbdetail_ = ob
            If ob Is Nothing Then
                Me._dbdetail_no = Nothing
            Else
                ' Example: dbdetail_no is 70 and record 70 is cached, and another record with key
                ' 71 is passed. The instance test guesses a change, this test fails, so 71 is
                ' stored and notified once.
                If Me._dbdetail_no.HasValue AndAlso Me._dbdetail_no = CType(ob, Global.melredor.Customer.Dbdetail).__primarykey Then
                    changed = False
                Else
                    Me._dbdetail_no = Convert.ToInt32(CType(ob, Global.melredor.Customer.Dbdetail).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("dbdetail_no")
        End Sub


        ''' <summary>
        ''' Nothing means no Crdetail link. _FromSQLReader fills this field with GetInt32, so the
        ''' column must hold a value the reader can return as Int32.
        ''' </summary>
        Private _crdetail_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property crdetail_no() As Integer?
            Get
                Return Me._crdetail_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: 0 and Nothing both mean no Crdetail link.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                ' Example: with 12 stored, assigning Nothing reaches PropertyModify as Nothing and
                ' counts as a change against 12. The existence query is skipped because value is
                ' empty, then the cache is emptied and the change notified.
                value = PropertyModify("crdetail_no", value)
                If (Not value.HasValue) Then
                    If (Me._crdetail_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._crdetail_no)) Then
                    changed = True
                End If
                If changed Then
                    ' Crdetail is checked only for a non-empty change under a non-loading context
                    ' with __checkForeignExists set.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Crdetail)(value) Then Throw New DatabaseNotFoundException(String.Format("CRDETAIL #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Crdetail_ = Nothing
                    Me._crdetail_no = value
                    Me.PropertyHasChanged("crdetail_no")
                End If
            End Set
        End Property


        Private _Crdetail_ As Crdetail = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnore()>
        Public Overridable ReadOnly Property Crdetail_() As Crdetail
            Get
                If Not Me._crdetail_no.HasValue Then Return Nothing
                ' Example: with crdetail_no 12 and record 12 cached, a read returns the record
                ' with no context call even if __AutoLoad is off. The exception below is raised
                ' only when the cache is empty.
                If Me._Crdetail_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadCrdetail_(False)
                    Else
                        Throw New Exception("Attempted to access Crdetail_ before calling loadCrdetail_ [CRDETAIL]")
                    End If
                End If
                Return Me._Crdetail_
            End Get
        End Property

        Public ReadOnly Property crdetail_no_NiceID As String
            Get
                If Not Me.crdetail_no.HasValue Then Return Nothing
                Dim id = Me.crdetail_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedCrdetail_() As Boolean
            If Me._Crdetail_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadCrdetail_()
            Me._Crdetail_ = Nothing
        End Sub

        Public Sub loadCrdetail_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadCrdetail_")
                End If
            End If
            If Not Me._crdetail_no.HasValue Then Me._Crdetail_ = Nothing : Return
            If (Not Me._Crdetail_ Is Nothing) AndAlso Not reload Then
                ' A cached Crdetail with a different key from crdetail_no is reloaded.
                If Me._Crdetail_ IsNot Nothing AndAlso CType(Me._Crdetail_, Global.melredor.Supplier.Crdetail).__primarykey <> Me._crdetail_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                ' Example: loadCrdetail_(True) with record 12 cached skips the key test, because
                ' that block runs only when reload is False. Record 12 is fetched again through
                ' Load.
                Me._Crdetail_ = ddx.LoadCached(Of Crdetail)(Me._crdetail_no)
            Else
                Me._Crdetail_ = ddx.Load(Of Crdetail)(Me._crdetail_no)
            End If
        End Sub

        ''' <summary>
        ''' Bypasses PropertyModify, the zero rule and the existence check. A key outside Int32
        ''' throws.
        ''' </summary>
        Public Sub setCrdetail_(ByVal ob As Crdetail)
            Dim changed As Boolean
            If Me.isloadedCrdetail_() Then
                If (Me.Crdetail_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Crdetail_ = ob
            If ob Is Nothing Then
                Me._crdetail_no = Nothing
            Else
                If Me._crdetail_no.HasValue AndAlso Me._crdetail_no = CType(ob, Global.melredor.Supplier.Crdetail).__primarykey Then
                    changed = False
                Else
                    ' Example: crdetail_no is Nothing and a record with key 0 is passed. The key
                    ' test fails because HasValue is False, 0 is stored, and crdetail_no_NiceID
                    ' then returns "0".
                    Me._crdetail_no = Convert.ToInt32(CType(ob, Global.melredor.Supplier.Crdetail).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("crdetail_no")
        End Sub


        ''' <summary>
        ''' Nothing means no Inv_Recur_Invoice link. After a real change through the setter, the
        ''' cached record is Nothing until the next load or set call.
        ''' </summary>
        Private _inv_recur_invoice_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property inv_recur_invoice_no() As Integer?
            Get
                Return Me._inv_recur_invoice_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: 0 leaves Inv_Recur_Invoice unlinked.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False

                ' Example: PropertyModify receives Nothing for both an assigned 0 and an assigned
                ' Nothing, and Integer? 90 for 90. What it returns drives every later step.
                value = PropertyModify("inv_recur_invoice_no", value)

                If (Not value.HasValue) Then
                    If (Me._inv_recur_invoice_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._inv_recur_invoice_no)) Then
                    changed = True
                End If

                If changed Then

                    ' A failed Inv_Recur_Invoice existence check leaves the old number and cached
                    ' record as they were.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' Example: assigning 90 with no context attached stores 90 without any
                        ' query, so a detached row accepts numbers that have no matching record.
                        If Not _ddx.Exists(Of Inv_Recur_Invoice)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_RECUR_INVOICE #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Inv_Recur_Invoice_ = Nothing

                    Me._inv_recur_invoice_no = value
                    Me.PropertyHasChanged("inv_recur_invoice_no")
                End If


            End Set
        End Property


        Private _Inv_Recur_Invoice_ As Inv_Recur_Invoice = Nothing
        <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)>
        Public Overridable ReadOnly Property Inv_Recur_Invoice_() As Inv_Recur_Invoice
            Get
                ' Example: inv_recur_invoice_no is Nothing and record 90 is still cached after
                ' _FromDictionary cleared the number. This returns Nothing and leaves the cached
                ' record in place.
                If Not Me._inv_recur_invoice_no.HasValue Then Return Nothing
                If Me._Inv_Recur_Invoice_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadInv_Recur_Invoice_(False)
                    Else
                        Throw New Exception("Attempted to access Inv_Recur_Invoice_ before calling loadInv_Recur_Invoice_ [INV_RECUR_INVOICE]")
                    End If
                End If
                Return Me._Inv_Recur_Invoice_
            End Get
        End Property

        Public ReadOnly Property inv_recur_invoice_no_NiceID As String
            Get
                If Not Me.inv_recur_invoice_no.HasValue Then Return Nothing
                Dim id = Me.inv_recur_invoice_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedInv_Recur_Invoice_() As Boolean
            If Me._Inv_Recur_Invoice_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadInv_Recur_Invoice_()
            Me._Inv_Recur_Invoice_ = Nothing
        End Sub

        Public Sub loadInv_Recur_Invoice_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadInv_Recur_Invoice_")
                End If
            End If
            If Not Me._inv_recur_invoice_no.HasValue Then Me._Inv_Recur_Invoice_ = Nothing : Return
            If (Not Me._Inv_Recur_Invoice_ Is Nothing) AndAlso Not reload Then
                ' Reloads when the cached Inv_Recur_Invoice key no longer equals
                ' inv_recur_invoice_no.
                If Me._Inv_Recur_Invoice_ IsNot Nothing AndAlso CType(Me._Inv_Recur_Invoice_, Global.melredor.Invoice.Inv_Recur_Invoice).__primarykey <> Me._inv_recur_invoice_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                Me._Inv_Recur_Invoice_ = ddx.LoadCached(Of Inv_Recur_Invoice)(Me._inv_recur_invoice_no)
            Else
                Me._Inv_Recur_Invoice_ = ddx.Load(Of Inv_Recur_Invoice)(Me._inv_recur_invoice_no)
            End If
        End Sub

        ''' <summary>
        ''' Direct link with no database check. Equal keys report no change.
        ''' </summary>
        Public Sub setInv_Recur_Invoice_(ByVal ob As Inv_Recur_Invoice)
            Dim changed As Boolean
            If Me.isloadedInv_Recur_Invoice_() Then
                If (Me.Inv_Recur_Invoice_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Inv_Recur_Invoice_ = ob
            If ob Is Nothing Then
                Me._inv_recur_invoice_no = Nothing
            Else
                ' Example: number 90 is stored, nothing is cached, and record 90 is passed. The
                ' cache is filled and no change is reported, so this call loads the cache without
                ' notifying.
                If Me._inv_recur_invoice_no.HasValue AndAlso Me._inv_recur_invoice_no = CType(ob, Global.melredor.Invoice.Inv_Recur_Invoice).__primarykey Then
                    changed = False
                Else
                    Me._inv_recur_invoice_no = Convert.ToInt32(CType(ob, Global.melredor.Invoice.Inv_Recur_Invoice).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("inv_recur_invoice_no")
        End Sub


        ''' <summary>
        ''' The _NiceID property for this link returns the digits or Nothing, never an empty string.
        ''' </summary>
        Private _inv_recur_invoice_detail_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property inv_recur_invoice_detail_no() As Integer?
            Get
                Return Me._inv_recur_invoice_detail_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: assigning 0 clears the Inv_Recur_Invoice_Detail link.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False
                value = PropertyModify("inv_recur_invoice_detail_no", value)
                If (Not value.HasValue) Then
                    If (Me._inv_recur_invoice_detail_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._inv_recur_invoice_detail_no)) Then
                    changed = True
                End If
                If changed Then
                    ' Queried only for a real change to a number, outside loading, with
                    ' __checkForeignExists on.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' Example: the check queries Inv_Recur_Invoice_Detail with the new number,
                        ' say 95. DatabaseNotFoundException, with 95 in its message, is thrown
                        ' only when that query returns False.
                        If Not _ddx.Exists(Of Inv_Recur_Invoice_Detail)(value) Then Throw New DatabaseNotFoundException(String.Format("INV_RECUR_INVOICE_DETAIL #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Inv_Recur_Invoice_Detail_ = Nothing
                    Me._inv_recur_invoice_detail_no = value
                    Me.PropertyHasChanged("inv_recur_invoice_detail_no")
                End If
            End Set
        End Property


        Private _Inv_Recur_Invoice_Detail_ As Inv_Recur_Invoice_Detail = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnore()>
        Public Overridable ReadOnly Property Inv_Recur_Invoice_Detail_() As Inv_Recur_Invoice_Detail
            Get
                ' The empty test runs before the cache test, so a cached record never shows while
                ' the number is Nothing.
                If Not Me._inv_recur_invoice_detail_no.HasValue Then Return Nothing
                If Me._Inv_Recur_Invoice_Detail_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadInv_Recur_Invoice_Detail_(False)
                    Else
                        Throw New Exception("Attempted to access Inv_Recur_Invoice_Detail_ before calling loadInv_Recur_Invoice_Detail_ [INV_RECUR_INVOICE_DETAIL]")
                    End If
                End If
                Return Me._Inv_Recur_Invoice_Detail_
            End Get
        End Property

        Public ReadOnly Property inv_recur_invoice_detail_no_NiceID As String
            Get
                If Not Me.inv_recur_invoice_detail_no.HasValue Then Return Nothing
                Dim id = Me.inv_recur_invoice_detail_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedInv_Recur_Invoice_Detail_() As Boolean
            If Me._Inv_Recur_Invoice_Detail_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadInv_Recur_Invoice_Detail_()
            Me._Inv_Recur_Invoice_Detail_ = Nothing
        End Sub

        Public Sub loadInv_Recur_Invoice_Detail_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadInv_Recur_Invoice_Detail_")
                End If
            End If
            ' A context is attached here. An empty number drops any cached record and returns, so
            ' the context is never asked for Nothing.
            If Not Me._inv_recur_invoice_detail_no.HasValue Then Me._Inv_Recur_Invoice_Detail_ = Nothing : Return
            If (Not Me._Inv_Recur_Invoice_Detail_ Is Nothing) AndAlso Not reload Then
                ' A key mismatch with the cached Inv_Recur_Invoice_Detail forces a fetch.
                If Me._Inv_Recur_Invoice_Detail_ IsNot Nothing AndAlso CType(Me._Inv_Recur_Invoice_Detail_, Global.melredor.Invoice.Inv_Recur_Invoice_Detail).__primarykey <> Me._inv_recur_invoice_detail_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                ' Example: loadInv_Recur_Invoice_Detail_(False, True) with record 95 cached and
                ' the number still 95 returns before this point, so cached has no effect when the
                ' cache is current.
                Me._Inv_Recur_Invoice_Detail_ = ddx.LoadCached(Of Inv_Recur_Invoice_Detail)(Me._inv_recur_invoice_detail_no)
            Else
                Me._Inv_Recur_Invoice_Detail_ = ddx.Load(Of Inv_Recur_Invoice_Detail)(Me._inv_recur_invoice_detail_no)
            End If
        End Sub

        ''' <summary>
        ''' No PropertyModify and no existence check. The passed object is cached even when no
        ''' change is reported.
        ''' </summary>
        Public Sub setInv_Recur_Invoice_Detail_(ByVal ob As Inv_Recur_Invoice_Detail)
            Dim changed As Boolean
            If Me.isloadedInv_Recur_Invoice_Detail_() Then
                If (Me.Inv_Recur_Invoice_Detail_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Inv_Recur_Invoice_Detail_ = ob
            If ob Is Nothing Then
                Me._inv_recur_invoice_detail_no = Nothing
            Else
                If Me._inv_recur_invoice_detail_no.HasValue AndAlso Me._inv_recur_invoice_detail_no = CType(ob, Global.melredor.Invoice.Inv_Recur_Invoice_Detail).__primarykey Then
                    changed = False
                Else
                    Me._inv_recur_invoice_detail_no = Convert.ToInt32(CType(ob, Global.melredor.Invoice.Inv_Recur_Invoice_Detail).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("inv_recur_invoice_detail_no")
        End Sub


        ''' <summary>
        ''' Nothing means no Dbcrapplication link. _ToDictionary writes this number, like each of
        ''' the other link numbers, and _FromDictionary reads it back under the same key.
        ''' </summary>
        Private _dbcrapplication_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property dbcrapplication_no() As Integer?
            Get
                Return Me._dbcrapplication_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: 0 means no Dbcrapplication link.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False

                ' Example: the number is already Nothing and a Dbcrapplication is still cached. If
                ' PropertyModify returns its input, assigning 0 is no change, so the cached record
                ' is kept.
                value = PropertyModify("dbcrapplication_no", value)

                If (Not value.HasValue) Then
                    If (Me._dbcrapplication_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._dbcrapplication_no)) Then
                    changed = True
                End If

                If changed Then

                    ' A missing Dbcrapplication row throws before the field or cache changes.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        If Not _ddx.Exists(Of Dbcrapplication)(value) Then Throw New DatabaseNotFoundException(String.Format("DBCRAPPLICATION #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._Dbcrapplication_ = Nothing

                    Me._dbcrapplication_no = value
                    Me.PropertyHasChanged("dbcrapplication_no")

                End If


            End Set
        End Property


        Private _Dbcrapplication_ As Dbcrapplication = Nothing
        <Newtonsoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)>
        Public Overridable ReadOnly Property Dbcrapplication_() As Dbcrapplication
            Get
                If Not Me._dbcrapplication_no.HasValue Then Return Nothing
                If Me._Dbcrapplication_ Is Nothing Then
                    If Me.__AutoLoad Then
                        ' Example: on a first read with __AutoLoad on and dbcrapplication_no 33,
                        ' loadDbcrapplication_(False) finds an empty cache, skips the key test and
                        ' fetches 33 through Load.
                        Me.loadDbcrapplication_(False)
                    Else
                        Throw New Exception("Attempted to access Dbcrapplication_ before calling loadDbcrapplication_ [DBCRAPPLICATION]")
                    End If
                End If
                Return Me._Dbcrapplication_
            End Get
        End Property

        Public ReadOnly Property dbcrapplication_no_NiceID As String
            Get
                If Not Me.dbcrapplication_no.HasValue Then Return Nothing
                Dim id = Me.dbcrapplication_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedDbcrapplication_() As Boolean
            If Me._Dbcrapplication_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadDbcrapplication_()
            Me._Dbcrapplication_ = Nothing
        End Sub

        Public Sub loadDbcrapplication_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadDbcrapplication_")
                End If
            End If
            If Not Me._dbcrapplication_no.HasValue Then Me._Dbcrapplication_ = Nothing : Return
            If (Not Me._Dbcrapplication_ Is Nothing) AndAlso Not reload Then
                ' Refetches when the cached Dbcrapplication key differs from dbcrapplication_no.
                If Me._Dbcrapplication_ IsNot Nothing AndAlso CType(Me._Dbcrapplication_, Global.melredor.Customer.Dbcrapplication).__primarykey <> Me._dbcrapplication_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                Me._Dbcrapplication_ = ddx.LoadCached(Of Dbcrapplication)(Me._dbcrapplication_no)
            Else
                Me._Dbcrapplication_ = ddx.Load(Of Dbcrapplication)(Me._dbcrapplication_no)
            End If
        End Sub

        ''' <summary>
        ''' Takes dbcrapplication_no from the object's key without an existence check or the zero
        ''' rule.
        ''' </summary>
        Public Sub setDbcrapplication_(ByVal ob As Dbcrapplication)
            Dim changed As Boolean
            If Me.isloadedDbcrapplication_() Then
                If (Me.Dbcrapplication_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._Dbcrapplication_ = ob
            If ob Is Nothing Then
                Me._dbcrapplication_no = Nothing
            Else
                ' Example: dbcrapplication_no is 33, record 33 is cached, and a new instance with
                ' key 33 is passed. The instance test guesses a change and this test resets it.
                ' The getter returns the new instance from then on.
                If Me._dbcrapplication_no.HasValue AndAlso Me._dbcrapplication_no = CType(ob, Global.melredor.Customer.Dbcrapplication).__primarykey Then
                    changed = False
                Else
                    Me._dbcrapplication_no = Convert.ToInt32(CType(ob, Global.melredor.Customer.Dbcrapplication).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("dbcrapplication_no")
        End Sub


        ''' <summary>
        ''' Nothing means no St_Multiple_Barcode link. A 0 is stored only through the bulk loaders
        ''' or setSt_Multiple_Barcode_.
        ''' </summary>
        Private _st_multiple_barcode_no As Integer?
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property st_multiple_barcode_no() As Integer?
            Get
                Return Me._st_multiple_barcode_no
            End Get
            Set(ByVal value As Integer?)
                ' Zero rule: 0 leaves St_Multiple_Barcode unlinked.
                If (Not value Is Nothing) AndAlso (Not value <> 0) Then value = Nothing
                Dim changed As Boolean = False

                ' Example: assigning 60 over 60 is no change, so no query runs and the cached
                ' St_Multiple_Barcode_ is kept, whatever its key.
                value = PropertyModify("st_multiple_barcode_no", value)

                If (Not value.HasValue) Then
                    If (Me._st_multiple_barcode_no.HasValue) Then changed = True
                ElseIf (Not value.Equals(Me._st_multiple_barcode_no)) Then
                    changed = True
                End If

                If changed Then

                    ' St_Multiple_Barcode is checked only for a non-empty change under a
                    ' non-loading context with __checkForeignExists set.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) Then
                        ' The message carries the number, for example "ST_MULTIPLE_BARCODE #60
                        ' Does Not Exist In Database [C_Import]". The exception leaves the row as
                        ' it was.
                        If Not _ddx.Exists(Of St_Multiple_Barcode)(value) Then Throw New DatabaseNotFoundException(String.Format("ST_MULTIPLE_BARCODE #{0} Does Not Exist In Database [C_Import]", value))
                    End If
                    Me._St_Multiple_Barcode_ = Nothing

                    Me._st_multiple_barcode_no = value
                    Me.PropertyHasChanged("st_multiple_barcode_no")

                End If


            End Set
        End Property


        Private _St_Multiple_Barcode_ As St_Multiple_Barcode = Nothing
        <System.Runtime.Serialization.IgnoreDataMember()> <Browsable(True)> <Newtonsoft.Json.JsonIgnore()>
        Public Overridable ReadOnly Property St_Multiple_Barcode_() As St_Multiple_Barcode
            Get
                If Not Me._st_multiple_barcode_no.HasValue Then Return Nothing
                If Me._St_Multiple_Barcode_ Is Nothing Then
                    If Me.__AutoLoad Then
                        Me.loadSt_Multiple_Barcode_(False)
                    Else
                        Throw New Exception("Attempted to access St_Multiple_Barcode_ before calling loadSt_Multiple_Barcode_ [ST_MULTIPLE_BARCODE]")
                    End If
                End If
                Return Me._St_Multiple_Barcode_
            End Get
        End Property

        Public ReadOnly Property st_multiple_barcode_no_NiceID As String
            Get
                If Not Me.st_multiple_barcode_no.HasValue Then Return Nothing
                Dim id = Me.st_multiple_barcode_no
                Return id.ToString
            End Get
        End Property

        Public Function isloadedSt_Multiple_Barcode_() As Boolean
            ' Example: after the setter changes the number from 60 to 61 this returns False. After
            ' loadSt_Multiple_Barcode_ fetches 61 it returns True.
            If Me._St_Multiple_Barcode_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadSt_Multiple_Barcode_()
            Me._St_Multiple_Barcode_ = Nothing
        End Sub

        Public Sub loadSt_Multiple_Barcode_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then
                    Return
                Else
                    Throw New Exception("_ddx DataContext not set - loadSt_Multiple_Barcode_")
                End If
            End If
            If Not Me._st_multiple_barcode_no.HasValue Then Me._St_Multiple_Barcode_ = Nothing : Return
            If (Not Me._St_Multiple_Barcode_ Is Nothing) AndAlso Not reload Then
                ' A stale cached St_Multiple_Barcode is fetched again when its key differs from
                ' st_multiple_barcode_no.
                If Me._St_Multiple_Barcode_ IsNot Nothing AndAlso CType(Me._St_Multiple_Barcode_, Global.melredor.Stock.St_Multiple_Barcode).__primarykey <> Me._st_multiple_barcode_no Then
                    GoTo LOADDATA
                End If
                Return
            End If

LOADDATA:
            If cached Then
                Me._St_Multiple_Barcode_ = ddx.LoadCached(Of St_Multiple_Barcode)(Me._st_multiple_barcode_no)
            Else
                Me._St_Multiple_Barcode_ = ddx.Load(Of St_Multiple_Barcode)(Me._st_multiple_barcode_no)
            End If
        End Sub

        ''' <summary>
        ''' Bypasses PropertyModify and the existence check. Equal keys report no change, even for a
        ''' new instance.
        ''' </summary>
        Public Sub setSt_Multiple_Barcode_(ByVal ob As St_Multiple_Barcode)
            Dim changed As Boolean
            If Me.isloadedSt_Multiple_Barcode_() Then
                If (Me.St_Multiple_Barcode_ IsNot ob) Then changed = True Else changed = False
            Else
                changed = True
            End If

            Me._St_Multiple_Barcode_ = ob
            If ob Is Nothing Then
                Me._st_multiple_barcode_no = Nothing
            Else
                If Me._st_multiple_barcode_no.HasValue AndAlso Me._st_multiple_barcode_no = CType(ob, Global.melredor.Stock.St_Multiple_Barcode).__primarykey Then
                    changed = False
                Else
                    ' Example: with 60 stored, passing a record whose key is 61 stores 61 and
                    ' notifies st_multiple_barcode_no. The existence query that the setter would
                    ' run does not happen here.
                    Me._st_multiple_barcode_no = Convert.ToInt32(CType(ob, Global.melredor.Stock.St_Multiple_Barcode).__primarykey)
                    changed = True
                End If
            End If
            If changed Then Me.PropertyHasChanged("st_multiple_barcode_no")
        End Sub

#End Region

#Region "Functions - Fields, FromDictionary, ToDictionary, FromSQLReader, Sanitize"

        ''' <summary>
        ''' Maps every accepted key to its type for SanitizeDictionary. There are 45 entries: the 25
        ''' stored fields plus one per link under the record property's name, typed Integer?. The
        ''' capacity of 25 is only a starting size, and the map is rebuilt on every call.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' The dictionary uses the default comparer, so its keys are case-sensitive and
            ' "Dbmaster_" and "dbmaster_no" are distinct. Add throws ArgumentException if a name
            ' appears twice.
            Dim dict As New Dictionary(Of String, Type)(25)
            dict.Add("importno", GetType(Int32))
            dict.Add("extprikey", GetType(String))
            dict.Add("prikey", GetType(Int32))
            dict.Add("source", GetType(String))
            dict.Add("tbl", GetType(String))
            dict.Add("dbcontactdetail_no", GetType(Integer?))
            ' _FromDictionary never reads this key or the other record-property names. Only the
            ' *_no keys set fields.
            dict.Add("Dbcontactdetail_", GetType(Integer?))
            dict.Add("dbconversations_no", GetType(Integer?))
            dict.Add("Dbconversations_", GetType(Integer?))
            dict.Add("dbmaster_no", GetType(Integer?))
            dict.Add("Dbmaster_", GetType(Integer?))
            dict.Add("dbmasteraddress_no", GetType(Integer?))
            dict.Add("Dbmasteraddress_", GetType(Integer?))
            dict.Add("employees_no", GetType(Integer?))
            dict.Add("Employees_", GetType(Integer?))
            dict.Add("gldetail_no", GetType(Integer?))
            dict.Add("Gldetail_", GetType(Integer?))
            dict.Add("glaccount_no", GetType(Integer?))
            dict.Add("Glaccount_", GetType(Integer?))
            dict.Add("stgroup_no", GetType(Integer?))
            dict.Add("Stgroup_", GetType(Integer?))
            dict.Add("stmaster_no", GetType(Integer?))
            dict.Add("Stmaster_", GetType(Integer?))
            dict.Add("crmaster_no", GetType(Integer?))
            dict.Add("Crmaster_", GetType(Integer?))
            dict.Add("crmasteraddress_no", GetType(Integer?))
            dict.Add("Crmasteraddress_", GetType(Integer?))
            dict.Add("crcontactdetail_no", GetType(Integer?))
            dict.Add("Crcontactdetail_", GetType(Integer?))
            dict.Add("inv_invoice_no", GetType(Integer?))
            dict.Add("Inv_Invoice_", GetType(Integer?))
            dict.Add("inv_invoice_detail_no", GetType(Integer?))
            dict.Add("Inv_Invoice_Detail_", GetType(Integer?))
            dict.Add("dbdetail_no", GetType(Integer?))
            dict.Add("Dbdetail_", GetType(Integer?))
            dict.Add("crdetail_no", GetType(Integer?))
            dict.Add("Crdetail_", GetType(Integer?))
            dict.Add("inv_recur_invoice_no", GetType(Integer?))
            dict.Add("Inv_Recur_Invoice_", GetType(Integer?))
            dict.Add("inv_recur_invoice_detail_no", GetType(Integer?))
            dict.Add("Inv_Recur_Invoice_Detail_", GetType(Integer?))
            dict.Add("dbcrapplication_no", GetType(Integer?))
            dict.Add("Dbcrapplication_", GetType(Integer?))
            dict.Add("st_multiple_barcode_no", GetType(Integer?))
            dict.Add("St_Multiple_Barcode_", GetType(Integer?))
            ' A new dictionary is built and returned on each call, so a caller that changes it
            ' does not affect any other call.
            Return dict
        End Function

        ''' <summary>
        ''' Passes dict through DDbase.SanitizeDictionary with this class's field map.
        ''' _FromDictionary calls this only when sanitize is True.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            ' Shared, so it can run before any C_Import exists. SanitizeDictionary decides what it
            ' keeps, drops or converts, using the types from _Fields.
            Return DDbase.SanitizeDictionary(_Fields, dict)
        End Function

        ''' <summary>
        ''' This writes backing fields directly. It skips PropertyModify, the length cut, the zero
        ''' rule, the existence checks and the change notification, and it does not clear cached
        ''' linked records. Keys missing from dict leave their fields as they are, so a partial
        ''' dictionary updates only the fields it names.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' With sanitize False, dict is read as given, and a Nothing dict throws
            ' NullReferenceException at the first TryGetValue. Reassigning dict changes only this
            ' method's parameter.
            If sanitize Then dict = _SanitizeDictionary(dict)
            ' value is reused for every key. It is read only after a successful TryGetValue has
            ' just set it.
            Dim value As Object = Nothing
            If dict.TryGetValue("importno", value) Then
                If value Is DBNull.Value Then
                    ' DBNull becomes 0 for the Int32 fields and Nothing for the strings and link
                    ' numbers.
                    Me._importno = CType(Nothing, Int32)
                Else
                    ' CType from Object converts rather than only unboxing. A boxed Long 5 or the
                    ' string "5" both give 5, and a null reference gives 0. A boxed Long above
                    ' Int32.MaxValue throws OverflowException.
                    Me._importno = CType(value, Int32)
                End If
            End If
            If dict.TryGetValue("extprikey", value) Then
                If value Is DBNull.Value Then
                    Me._extprikey = CType(Nothing, String)
                Else
                    ' The setter's 100-character cut is bypassed, so a longer extprikey is stored
                    ' whole.
                    Me._extprikey = CType(value, String)
                End If
            End If
            If dict.TryGetValue("prikey", value) Then
                If value Is DBNull.Value Then
                    Me._prikey = CType(Nothing, Int32)
                Else
                    ' prikey uses the same conversion as importno. A DBNull and a null reference
                    ' both end as 0.
                    Me._prikey = CType(value, Int32)
                End If
            End If
            If dict.TryGetValue("source", value) Then
                If value Is DBNull.Value Then
                    Me._source = CType(Nothing, String)
                Else
                    ' Like extprikey, source keeps any length here. A later assignment through the
                    ' source setter would cut it to 200.
                    Me._source = CType(value, String)
                End If
            End If
            If dict.TryGetValue("tbl", value) Then
                If value Is DBNull.Value Then
                    Me._tbl = CType(Nothing, String)
                Else
                    Me._tbl = CType(value, String)
                End If
            End If
            ' A link of 0 is stored here as 0, not as Nothing, and any cached Dbcontactdetail_ is
            ' kept. loadDbcontactdetail_ detects the resulting key mismatch when it is called.
            If dict.TryGetValue("dbcontactdetail_no", value) Then
                If value Is DBNull.Value Then
                    Me._dbcontactdetail_no = CType(Nothing, Integer?)
                Else
                    ' A null reference, as _ToDictionary writes for an empty link, takes this
                    ' branch rather than the DBNull one and still ends as Nothing. A boxed 0 ends
                    ' as 0 and counts as a link.
                    Me._dbcontactdetail_no = CType(value, Integer?)
                End If
            End If

            ' The remaining link keys follow the dbcontactdetail_no pattern. With a dictionary
            ' built on the default comparer, a key in another case, such as "DbConversations_no",
            ' is not found and leaves its field unchanged.
            If dict.TryGetValue("dbconversations_no", value) Then
                If value Is DBNull.Value Then
                    Me._dbconversations_no = CType(Nothing, Integer?)
                Else
                    Me._dbconversations_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("dbmaster_no", value) Then
                If value Is DBNull.Value Then
                    Me._dbmaster_no = CType(Nothing, Integer?)
                Else
                    Me._dbmaster_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("dbmasteraddress_no", value) Then
                If value Is DBNull.Value Then
                    Me._dbmasteraddress_no = CType(Nothing, Integer?)
                Else
                    Me._dbmasteraddress_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("employees_no", value) Then
                If value Is DBNull.Value Then
                    Me._employees_no = CType(Nothing, Integer?)
                Else
                    Me._employees_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("gldetail_no", value) Then
                If value Is DBNull.Value Then
                    Me._gldetail_no = CType(Nothing, Integer?)
                Else
                    Me._gldetail_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("glaccount_no", value) Then
                If value Is DBNull.Value Then
                    Me._glaccount_no = CType(Nothing, Integer?)
                Else
                    Me._glaccount_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("stgroup_no", value) Then
                If value Is DBNull.Value Then
                    Me._stgroup_no = CType(Nothing, Integer?)
                Else
                    Me._stgroup_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("stmaster_no", value) Then
                If value Is DBNull.Value Then
                    Me._stmaster_no = CType(Nothing, Integer?)
                Else
                    Me._stmaster_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("crmaster_no", value) Then
                If value Is DBNull.Value Then
                    Me._crmaster_no = CType(Nothing, Integer?)
                Else
                    Me._crmaster_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("crmasteraddress_no", value) Then
                If value Is DBNull.Value Then
                    Me._crmasteraddress_no = CType(Nothing, Integer?)
                Else
                    Me._crmasteraddress_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("crcontactdetail_no", value) Then
                If value Is DBNull.Value Then
                    Me._crcontactdetail_no = CType(Nothing, Integer?)
                Else
                    Me._crcontactdetail_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("inv_invoice_no", value) Then
                If value Is DBNull.Value Then
                    Me._inv_invoice_no = CType(Nothing, Integer?)
                Else
                    Me._inv_invoice_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("inv_invoice_detail_no", value) Then
                If value Is DBNull.Value Then
                    Me._inv_invoice_detail_no = CType(Nothing, Integer?)
                Else
                    Me._inv_invoice_detail_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("dbdetail_no", value) Then
                If value Is DBNull.Value Then
                    Me._dbdetail_no = CType(Nothing, Integer?)
                Else
                    Me._dbdetail_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("crdetail_no", value) Then
                If value Is DBNull.Value Then
                    Me._crdetail_no = CType(Nothing, Integer?)
                Else
                    Me._crdetail_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("inv_recur_invoice_no", value) Then
                If value Is DBNull.Value Then
                    Me._inv_recur_invoice_no = CType(Nothing, Integer?)
                Else
                    Me._inv_recur_invoice_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("inv_recur_invoice_detail_no", value) Then
                If value Is DBNull.Value Then
                    Me._inv_recur_invoice_detail_no = CType(Nothing, Integer?)
                Else
                    Me._inv_recur_invoice_detail_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("dbcrapplication_no", value) Then
                If value Is DBNull.Value Then
                    Me._dbcrapplication_no = CType(Nothing, Integer?)
                Else
                    Me._dbcrapplication_no = CType(value, Integer?)
                End If
            End If

            If dict.TryGetValue("st_multiple_barcode_no", value) Then
                If value Is DBNull.Value Then
                    Me._st_multiple_barcode_no = CType(Nothing, Integer?)
                Else
                    ' None of these writes calls PropertyHasChanged, so observers of this row
                    ' learn of a bulk load only from the caller.
                    Me._st_multiple_barcode_no = CType(value, Integer?)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Exactly 25 entries, matching the capacity: the five scalar fields and the twenty link
        ''' numbers, never the record objects. An empty link is added as Nothing, which boxes to a
        ''' null reference rather than DBNull, and _FromDictionary reads it back as Nothing.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(25)
            ' A new field must be added here, in _Fields, in _FromDictionary and in
            ' _FromSQLReader, and the capacity raised to match.
            dict.Add("importno", Me._importno)
            ' Strings go in as held. That includes text longer than the setter limits when it came
            ' from a bulk load.
            dict.Add("extprikey", Me._extprikey)
            dict.Add("prikey", Me._prikey)
            dict.Add("source", Me._source)
            dict.Add("tbl", Me._tbl)
            dict.Add("dbcontactdetail_no", Me._dbcontactdetail_no)
            dict.Add("dbconversations_no", Me._dbconversations_no)
            dict.Add("dbmaster_no", Me._dbmaster_no)
            dict.Add("dbmasteraddress_no", Me._dbmasteraddress_no)
            dict.Add("employees_no", Me._employees_no)
            dict.Add("gldetail_no", Me._gldetail_no)
            dict.Add("glaccount_no", Me._glaccount_no)
            dict.Add("stgroup_no", Me._stgroup_no)
            dict.Add("stmaster_no", Me._stmaster_no)
            dict.Add("crmaster_no", Me._crmaster_no)
            dict.Add("crmasteraddress_no", Me._crmasteraddress_no)
            dict.Add("crcontactdetail_no", Me._crcontactdetail_no)
            dict.Add("inv_invoice_no", Me._inv_invoice_no)
            dict.Add("inv_invoice_detail_no", Me._inv_invoice_detail_no)
            dict.Add("dbdetail_no", Me._dbdetail_no)
            dict.Add("crdetail_no", Me._crdetail_no)
            dict.Add("inv_recur_invoice_no", Me._inv_recur_invoice_no)
            dict.Add("inv_recur_invoice_detail_no", Me._inv_recur_invoice_detail_no)
            dict.Add("dbcrapplication_no", Me._dbcrapplication_no)
            dict.Add("st_multiple_barcode_no", Me._st_multiple_barcode_no)
            ' A new dictionary is built on each call, and the boxed numbers are copies, so editing
            ' the result never changes this row.
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, and a column absent from colidx leaves its
        ''' field unchanged. Like _FromDictionary, this writes fields directly, with no
        ''' notification, no checks and no clearing of cached records.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            ' colidx must map names to ordinals that are valid for reader. A Nothing colidx throws
            ' NullReferenceException at the first lookup, and idx is reused for every column.
            Dim idx As Integer = 0
            If colidx.TryGetValue("importno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._importno = CType(Nothing, Int32)
                Else
                    ' IsDBNull is tested before each Get call, so a NULL never reaches GetInt32 or
                    ' GetString. For the two Int32 fields a NULL becomes 0.
                    Me._importno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("extprikey", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._extprikey = CType(Nothing, String)
                Else
                    ' GetString and GetInt32 need columns the reader can return as those types.
                    ' Strings are stored without the setters' length cut.
                    Me._extprikey = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("prikey", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._prikey = CType(Nothing, Int32)
                Else
                    Me._prikey = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("source", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._source = CType(Nothing, String)
                Else
                    Me._source = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("tbl", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._tbl = CType(Nothing, String)
                Else
                    Me._tbl = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("dbcontactdetail_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dbcontactdetail_no = CType(Nothing, Integer?)
                Else
                    ' A stored 0 stays 0 here. Only the dbcontactdetail_no setter turns 0 into
                    ' Nothing.
                    Me._dbcontactdetail_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            ' Each remaining link column follows the same pattern. A NULL becomes Nothing, any
            ' integer including 0 is stored as read, and a column missing from colidx keeps its
            ' old number and cached record.
            If colidx.TryGetValue("dbconversations_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dbconversations_no = CType(Nothing, Integer?)
                Else
                    Me._dbconversations_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("dbmaster_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dbmaster_no = CType(Nothing, Integer?)
                Else
                    Me._dbmaster_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("dbmasteraddress_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dbmasteraddress_no = CType(Nothing, Integer?)
                Else
                    Me._dbmasteraddress_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("employees_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._employees_no = CType(Nothing, Integer?)
                Else
                    Me._employees_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("gldetail_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._gldetail_no = CType(Nothing, Integer?)
                Else
                    Me._gldetail_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("glaccount_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._glaccount_no = CType(Nothing, Integer?)
                Else
                    Me._glaccount_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("stgroup_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._stgroup_no = CType(Nothing, Integer?)
                Else
                    Me._stgroup_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("stmaster_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._stmaster_no = CType(Nothing, Integer?)
                Else
                    Me._stmaster_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("crmaster_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._crmaster_no = CType(Nothing, Integer?)
                Else
                    Me._crmaster_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("crmasteraddress_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._crmasteraddress_no = CType(Nothing, Integer?)
                Else
                    Me._crmasteraddress_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("crcontactdetail_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._crcontactdetail_no = CType(Nothing, Integer?)
                Else
                    Me._crcontactdetail_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("inv_invoice_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._inv_invoice_no = CType(Nothing, Integer?)
                Else
                    Me._inv_invoice_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("inv_invoice_detail_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._inv_invoice_detail_no = CType(Nothing, Integer?)
                Else
                    Me._inv_invoice_detail_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("dbdetail_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dbdetail_no = CType(Nothing, Integer?)
                Else
                    Me._dbdetail_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("crdetail_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._crdetail_no = CType(Nothing, Integer?)
                Else
                    Me._crdetail_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("inv_recur_invoice_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._inv_recur_invoice_no = CType(Nothing, Integer?)
                Else
                    Me._inv_recur_invoice_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("inv_recur_invoice_detail_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._inv_recur_invoice_detail_no = CType(Nothing, Integer?)
                Else
                    Me._inv_recur_invoice_detail_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("dbcrapplication_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dbcrapplication_no = CType(Nothing, Integer?)
                Else
                    Me._dbcrapplication_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

            If colidx.TryGetValue("st_multiple_barcode_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._st_multiple_barcode_no = CType(Nothing, Integer?)
                Else
                    ' The cached records stay as they were. After a new row is read, the getters
                    ' may return records that belong to the previous numbers until each loader is
                    ' called.
                    Me._st_multiple_barcode_no = CType(reader.GetInt32(idx), Integer?)
                End If
            End If

        End Sub

#End Region

    End Class

End Namespace
