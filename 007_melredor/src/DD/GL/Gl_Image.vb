' Maps one row of the GL_IMAGE table onto a DDbase object: an integer primary key, a plain integer
' auditno, and six nullable integer keys that each point at a row of another table. Each key
' setter turns 0 into Nothing, can check through the attached MelreDorContext that the target row
' exists, drops the cached related object and raises a change notice. Each key has a read-only
' property that loads its related object on first use through a load method, and a set method that
' takes an object and copies its key back. Rows come in through _FromSQLReader or _FromDictionary,
' which write the backing fields directly with no checks or notices. They go out through
' _ToDictionary, which carries only the eight key columns.
Imports melredor.Interfaces
Imports melredor.Common
Imports melredor.GL

Namespace DD.GL
    ''' <summary>
    ''' Only the key properties are DataMember. The related-object properties carry IgnoreDataMember
    ''' and JsonIgnore, so data-contract or JSON output holds ids alone and the objects must be
    ''' loaded again from a context.
    ''' </summary>
    <Serializable()>
    <System.Runtime.Serialization.DataContract()>
    Public Class Gl_Image
        Inherits DDbase

        ''' <summary>
        ''' Fixed table name this type reports through the overridden base property.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __table As String
            Get
                Return "GL_IMAGE"
            End Get
        End Property

        ''' <summary>
        ''' Generic key access for base-class code. The getter boxes glimageno. The setter converts
        ''' with CType to Integer and goes through the glimageno property, so a key set this way
        ''' still passes PropertyModify and raises a notice only when the value differs.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Public Overrides Property __primarykey As Object
            Get
                Return glimageno
            End Get
            Set(value As Object)
                glimageno = CType(value, Integer)
            End Set
        End Property
        ''' <summary>
        ''' Column name of the primary key; it is the same name used as the dictionary and reader
        ''' key for glimageno below.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "glimageno"
            End Get
        End Property

        'Fields'
        Private _glimageno As Int32 ' [GL_IMAGE]
        ''' <summary>
        ''' Each nullable key field is paired with a cached related object. The key setters reset
        ''' the cache whenever the key changes. _FromDictionary and _FromSQLReader do not reset it,
        ''' so the load methods compare the cached object's key with the field before trusting it.
        ''' </summary>
        Private _ajno As Nullable(Of Int32) 'ajno [GL_ADJUSTMENTJOURNAL]
        Private _Aj As melredor.GL.Gl_Adjustmentjournal = Nothing
        Private _cjno As Nullable(Of Int32) 'cjno [GL_CASH_JOURNAL]
        Private _Cj As melredor.GL.Gl_Cash_Journal = Nothing
        Private _bankdetailno As Nullable(Of Int32) 'bankdetailno [GL_BANK_DETAIL]
        Private _Bankdetail As melredor.GL.Gl_Bank_Detail = Nothing
        Private _banktransno As Nullable(Of Int32) 'banktransno [GL_BANK_TRANSACTION]
        Private _Banktrans As melredor.GL.Gl_Bank_Transaction = Nothing
        ''' <summary>
        ''' Plain integer with no related object and no existence check; it cannot hold Nothing, so
        ''' a null column reads back as 0.
        ''' </summary>
        Private _auditno As Int32 ' [GL_IMAGE]
        Private _gldetailno As Nullable(Of Int32) 'gldetailno [GLDETAIL]
        Private _Gldetail As melredor.GL.Gldetail = Nothing
        Private _docimgno As Nullable(Of Int32) 'docimgno [C_DOCUMENT_IMAGE]
        Private _Docimg As C_Document_Image = Nothing

        'NiceID Strings'
        Public ReadOnly Property glimageno_NiceID As String
            Get
                ' Display form of the key as its decimal digits, e.g. 42 gives "42".
                Return glimageno.ToString
            End Get
        End Property
        ''' <summary>
        ''' Setting the primary key first passes the value through PropertyModify, then stores it
        ''' and raises a notice for "glimageno" only if the result differs from the stored value, so
        ''' setting 42 twice notifies once. No zero-to-Nothing step or existence check applies here.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property glimageno As Int32
            Get
                Return _glimageno
            End Get
            Set(value As Int32)
                Dim changed As Boolean = False
                value = PropertyModify("glimageno", value)
                If _glimageno <> value Then
                    changed = True
                End If
                If changed Then
                    _glimageno = value
                    Me.PropertyHasChanged("glimageno")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property ajno As Nullable(Of Int32)
            Get
                Return _ajno
            End Get
            Set(value As Nullable(Of Int32))
                Dim changed As Boolean = False
                ' The empty first branch never matches anything: comparing a null Nullable with =
                ' yields Nothing, which If treats as False, so a null value falls through both
                ' tests unchanged. Only an exact 0 matches the second test and becomes Nothing, so
                ' 0 and Nothing both mean no link.
                If value = Nothing Then

                ElseIf value = New Integer Then
                    value = Nothing

                End If
                ' PropertyModify runs after the zero rule, so it sees Nothing rather than 0, and
                ' its result is what gets compared and stored.
                value = PropertyModify("ajno", value)
                ' Nothing counts as its own value here. Nothing over Nothing is no change, Nothing
                ' over 5 is a change, and 5 over 5 is not, since Equals compares the held values.
                If value Is Nothing Then
                    If _ajno IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_ajno) Then changed = True
                End If
                If changed Then
                    ' The existence query runs only when four things hold: a context is attached,
                    ' the new value is not Nothing, the context is not loading, and
                    ' __checkForeignExists is set. Clearing a key never queries. A missing row
                    ' throws before any field is assigned, so the key and cached object stay as
                    ' they were.
                    If (_ddx IsNot Nothing) AndAlso (value IsNot Nothing) AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of melredor.GL.Gl_Adjustmentjournal)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("GL_ADJUSTMENTJOURNAL #{0} Does Not Exist In Database [Gl_Image]", value))
                        End If
                    End If
                    ' The cache is dropped before the new key is stored so Aj never hands back an
                    ' object for the old key; the next access loads again.
                    _Aj = Nothing
                    _ajno = value
                    Me.PropertyHasChanged("ajno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' With no key this returns Nothing without touching the context. With a key but no cached
        ''' object, it calls loadAj when __AutoLoad is set and throws otherwise, so callers without
        ''' auto-load must call loadAj first. With __AutoLoad set but no context, loadAj returns
        ''' quietly and this returns Nothing even though ajno has a value.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()>
        <System.Runtime.Serialization.IgnoreDataMember()>
        <System.ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Aj As melredor.GL.Gl_Adjustmentjournal
            Get
                If _ajno Is Nothing Then Return Nothing
                If _Aj Is Nothing Then
                    If Me.__AutoLoad Then
                        loadAj()
                    Else
                        Throw New Exception("Attempted to access Aj before calling loadAj [GL_ADJUSTMENTJOURNAL]")
                    End If
                End If
                Return _Aj
            End Get
        End Property


        ''' <summary>
        ''' Gives Nothing rather than an empty string when no key is set, otherwise the key digits,
        ''' e.g. 17 gives "17".
        ''' </summary>
        Public ReadOnly Property ajno_NiceID As String
            Get
                If ajno Is Nothing Then Return Nothing
                Return ajno.ToString
            End Get
        End Property
        ''' <summary>
        ''' Reports only whether an object is cached, not whether its key still equals ajno.
        ''' </summary>
        Public Function isloadedAj() As Boolean
            If _Aj Is Nothing Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Drops the cached object but keeps ajno, so the next Aj access or loadAj call fetches it
        ''' again.
        ''' </summary>
        Public Sub unloadAj()
            _Aj = Nothing
        End Sub
        ''' <summary>
        ''' Without a context this is a silent no-op in auto-load mode and throws otherwise. A null
        ''' key clears the cache. With reload False, a cached object whose __primarykey equals _ajno
        ''' is kept and no query runs. For example, with _ajno 7 and a cached object keyed 7 it
        ''' returns at once, but after _FromSQLReader sets _ajno to 8 the keys differ and the object
        ''' is fetched. reload True always fetches, and cached chooses LoadCached over Load.
        ''' </summary>
        Public Sub loadAj(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadAj")
            End If
            If _ajno Is Nothing Then _Aj = Nothing : Exit Sub
            If _Aj IsNot Nothing Then
                If reload = False Then
                    If _Aj IsNot Nothing Then
                        ' The empty Then branch lets a key mismatch fall through to the load
                        ' below; only a match exits early.
                        If _Aj.__primarykey <> _ajno Then
                        Else
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Aj = ddx.LoadCached(Of melredor.GL.Gl_Adjustmentjournal)(_ajno)
            Else
                _Aj = ddx.Load(Of melredor.GL.Gl_Adjustmentjournal)(_ajno)
            End If
        End Sub
        ''' <summary>
        ''' Links an object directly, bypassing the ajno setter: there is no PropertyModify call and
        ''' no existence check, and _Aj is always replaced with ob. For a non-null ob the notice
        ''' depends only on the keys. With _ajno 3 and ob keyed 3 nothing is raised; with ob keyed
        ''' 9, _ajno becomes 9 and "ajno" is raised. Passing Nothing clears the key and always
        ''' raises the notice, since changed is then True whether or not an object was loaded.
        ''' </summary>
        Public Sub setAj(ob As melredor.GL.Gl_Adjustmentjournal)
            Dim changed As Boolean
            ' Aj is read only when something is cached, so this comparison never starts a load.
            If isloadedAj() Then
                If Not Aj Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Aj = ob
            If ob Is Nothing Then
                _ajno = Nothing
            Else
                If _ajno IsNot Nothing AndAlso _ajno = ob.__primarykey Then
                    changed = False
                Else
                    ' Convert.ToInt32 turns the Object-typed key into the stored integer: a boxed
                    ' Long of 9 becomes 9, and one beyond Int32 range throws OverflowException.
                    _ajno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                Me.PropertyHasChanged("ajno")
            End If
        End Sub

        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property cjno As Nullable(Of Int32)
            Get
                Return _cjno
            End Get
            Set(value As Nullable(Of Int32))
                Dim changed As Boolean = False
                ' Same zero rule as ajno. Setting cjno to 0 stores Nothing, and if cjno held 12
                ' that counts as a change and raises "cjno".
                If value = Nothing Then

                ElseIf value = New Integer Then
                    value = Nothing

                End If
                value = PropertyModify("cjno", value)
                If value Is Nothing Then
                    If _cjno IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_cjno) Then changed = True
                End If
                If changed Then
                    ' The existence check for GL_CASH_JOURNAL follows the same four conditions as
                    ' for ajno, and a missing row throws before cjno or Cj change.
                    If (_ddx IsNot Nothing) AndAlso (value IsNot Nothing) AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of melredor.GL.Gl_Cash_Journal)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("GL_CASH_JOURNAL #{0} Does Not Exist In Database [Gl_Image]", value))
                        End If
                    End If
                    _Cj = Nothing
                    _cjno = value
                    Me.PropertyHasChanged("cjno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same lazy rules as Aj: a null cjno gives Nothing, and a missing cached object either
        ''' auto-loads or throws.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()>
        <System.Runtime.Serialization.IgnoreDataMember()>
        <System.ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Cj As melredor.GL.Gl_Cash_Journal
            Get
                If _cjno Is Nothing Then Return Nothing
                If _Cj Is Nothing Then
                    If Me.__AutoLoad Then
                        loadCj()
                    Else
                        Throw New Exception("Attempted to access Cj before calling loadCj [GL_CASH_JOURNAL]")
                    End If
                End If
                Return _Cj
            End Get
        End Property


        Public ReadOnly Property cjno_NiceID As String
            Get
                If cjno Is Nothing Then Return Nothing
                Return cjno.ToString
            End Get
        End Property
        Public Function isloadedCj() As Boolean
            If _Cj Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadCj()
            _Cj = Nothing
        End Sub
        ''' <summary>
        ''' Same flow as loadAj. A cached Cj is reused only while its __primarykey still equals
        ''' _cjno and reload is False.
        ''' </summary>
        Public Sub loadCj(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadCj")
            End If
            If _cjno Is Nothing Then _Cj = Nothing : Exit Sub
            If _Cj IsNot Nothing Then
                If reload = False Then
                    If _Cj IsNot Nothing Then
                        If _Cj.__primarykey <> _cjno Then
                        Else
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Cj = ddx.LoadCached(Of melredor.GL.Gl_Cash_Journal)(_cjno)
            Else
                _Cj = ddx.Load(Of melredor.GL.Gl_Cash_Journal)(_cjno)
            End If
        End Sub
        ''' <summary>
        ''' Same flow as setAj. Replacing a loaded Cj with a different instance whose key equals
        ''' cjno swaps the object but raises no notice, because the key test resets changed to
        ''' False.
        ''' </summary>
        Public Sub setCj(ob As melredor.GL.Gl_Cash_Journal)
            Dim changed As Boolean
            If isloadedCj() Then
                If Not Cj Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Cj = ob
            If ob Is Nothing Then
                _cjno = Nothing
            Else
                If _cjno IsNot Nothing AndAlso _cjno = CType(ob, Gl_Cash_Journal).__primarykey Then
                    changed = False
                Else
                    _cjno = Convert.ToInt32(CType(ob, Gl_Cash_Journal).__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                Me.PropertyHasChanged("cjno")
            End If
        End Sub

        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property bankdetailno As Nullable(Of Int32)
            Get
                Return _bankdetailno
            End Get
            Set(value As Nullable(Of Int32))
                Dim changed As Boolean = False
                ' Zero rule again: bankdetailno set to 0 is stored as Nothing; set to 0 while
                ' already Nothing, nothing changes and no notice is raised.
                If value = Nothing Then

                ElseIf value = New Integer Then
                    value = Nothing

                End If
                value = PropertyModify("bankdetailno", value)
                If value Is Nothing Then
                    If _bankdetailno IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_bankdetailno) Then changed = True
                End If
                If changed Then
                    ' With a context attached and not loading, setting bankdetailno to a value
                    ' with no GL_BANK_DETAIL row throws DatabaseNotFoundException, and the message
                    ' carries the rejected value.
                    If (_ddx IsNot Nothing) AndAlso (value IsNot Nothing) AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of melredor.GL.Gl_Bank_Detail)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("GL_BANK_DETAIL #{0} Does Not Exist In Database [Gl_Image]", value))
                        End If
                    End If
                    _Bankdetail = Nothing
                    _bankdetailno = value
                    Me.PropertyHasChanged("bankdetailno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A null key returns Nothing; otherwise the cached object, loaded on demand only when
        ''' __AutoLoad is set.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()>
        <System.Runtime.Serialization.IgnoreDataMember()>
        <System.ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Bankdetail As melredor.GL.Gl_Bank_Detail
            Get
                If _bankdetailno Is Nothing Then Return Nothing
                If _Bankdetail Is Nothing Then
                    If Me.__AutoLoad Then
                        loadBankdetail()
                    Else
                        Throw New Exception("Attempted to access Bankdetail before calling loadBankdetail [GL_BANK_DETAIL]")
                    End If
                End If
                Return _Bankdetail
            End Get
        End Property


        Public ReadOnly Property bankdetailno_NiceID As String
            Get
                If bankdetailno Is Nothing Then Return Nothing
                Return bankdetailno.ToString
            End Get
        End Property
        Public Function isloadedBankdetail() As Boolean
            If _Bankdetail Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadBankdetail()
            _Bankdetail = Nothing
        End Sub
        ''' <summary>
        ''' Reload rules as in loadAj; call with reload True to replace a cached object even when
        ''' its key already matches.
        ''' </summary>
        Public Sub loadBankdetail(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadBankdetail")
            End If
            If _bankdetailno Is Nothing Then _Bankdetail = Nothing : Exit Sub
            If _Bankdetail IsNot Nothing Then
                If reload = False Then
                    If _Bankdetail IsNot Nothing Then
                        If _Bankdetail.__primarykey <> _bankdetailno Then
                        Else
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Bankdetail = ddx.LoadCached(Of melredor.GL.Gl_Bank_Detail)(_bankdetailno)
            Else
                _Bankdetail = ddx.Load(Of melredor.GL.Gl_Bank_Detail)(_bankdetailno)
            End If
        End Sub
        ''' <summary>
        ''' Same flow as setAj: no existence check, the cache is always replaced, and the notice
        ''' depends on whether the key changed, or always fires for Nothing.
        ''' </summary>
        Public Sub setBankdetail(ob As melredor.GL.Gl_Bank_Detail)
            Dim changed As Boolean
            If isloadedBankdetail() Then
                If Not Bankdetail Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Bankdetail = ob
            If ob Is Nothing Then
                _bankdetailno = Nothing
            Else
                If _bankdetailno IsNot Nothing AndAlso _bankdetailno = ob.__primarykey Then
                    changed = False
                Else
                    _bankdetailno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                Me.PropertyHasChanged("bankdetailno")
            End If
        End Sub

        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property banktransno As Nullable(Of Int32)
            Get
                Return _banktransno
            End Get
            Set(value As Nullable(Of Int32))
                Dim changed As Boolean = False
                ' banktransno set to 0 is stored as Nothing, so a stored 0 can only come in
                ' through _FromDictionary, which skips this rule.
                If value = Nothing Then

                ElseIf value = New Integer Then
                    value = Nothing

                End If
                value = PropertyModify("banktransno", value)
                If value Is Nothing Then
                    If _banktransno IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_banktransno) Then changed = True
                End If
                If changed Then
                    ' GL_BANK_TRANSACTION existence is checked only under the same four
                    ' conditions; while the context is loading, any value is accepted.
                    If (_ddx IsNot Nothing) AndAlso (value IsNot Nothing) AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of melredor.GL.Gl_Bank_Transaction)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("GL_BANK_TRANSACTION #{0} Does Not Exist In Database [Gl_Image]", value))
                        End If
                    End If
                    _Banktrans = Nothing
                    _banktransno = value
                    Me.PropertyHasChanged("banktransno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Lazy access to the related object; it throws when not loaded and __AutoLoad is off.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()>
        <System.Runtime.Serialization.IgnoreDataMember()>
        <System.ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Banktrans As melredor.GL.Gl_Bank_Transaction
            Get
                If _banktransno Is Nothing Then Return Nothing
                If _Banktrans Is Nothing Then
                    If Me.__AutoLoad Then
                        loadBanktrans()
                    Else
                        Throw New Exception("Attempted to access Banktrans before calling loadBanktrans [GL_BANK_TRANSACTION]")
                    End If
                End If
                Return _Banktrans
            End Get
        End Property


        Public ReadOnly Property banktransno_NiceID As String
            Get
                If banktransno Is Nothing Then Return Nothing
                Return banktransno.ToString
            End Get
        End Property
        Public Function isloadedBanktrans() As Boolean
            If _Banktrans Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadBanktrans()
            _Banktrans = Nothing
        End Sub
        ''' <summary>
        ''' Same reload and cache choice as loadAj; a null banktransno clears the cache without
        ''' touching the context.
        ''' </summary>
        Public Sub loadBanktrans(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadBanktrans")
            End If
            If _banktransno Is Nothing Then _Banktrans = Nothing : Exit Sub
            If _Banktrans IsNot Nothing Then
                If reload = False Then
                    If _Banktrans IsNot Nothing Then
                        If _Banktrans.__primarykey <> _banktransno Then
                        Else
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Banktrans = ddx.LoadCached(Of melredor.GL.Gl_Bank_Transaction)(_banktransno)
            Else
                _Banktrans = ddx.Load(Of melredor.GL.Gl_Bank_Transaction)(_banktransno)
            End If
        End Sub
        ''' <summary>
        ''' Same key sync as setAj; ob keyed 4 over banktransno 4 raises nothing, over banktransno 6
        ''' stores 4 and raises "banktransno".
        ''' </summary>
        Public Sub setBanktrans(ob As melredor.GL.Gl_Bank_Transaction)
            Dim changed As Boolean
            If isloadedBanktrans() Then
                If Not Banktrans Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Banktrans = ob
            If ob Is Nothing Then
                _banktransno = Nothing
            Else
                If _banktransno IsNot Nothing AndAlso _banktransno = ob.__primarykey Then
                    changed = False
                Else
                    _banktransno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                Me.PropertyHasChanged("banktransno")
            End If
        End Sub

        ''' <summary>
        ''' Like glimageno: PropertyModify, then store and notify only on a real change. A 0 is kept
        ''' as 0, not turned into Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property auditno As Int32
            Get
                Return _auditno
            End Get
            Set(value As Int32)
                Dim changed As Boolean = False
                value = PropertyModify("auditno", value)
                If _auditno <> value Then
                    changed = True
                End If
                If changed Then
                    _auditno = value
                    Me.PropertyHasChanged("auditno")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property gldetailno As Nullable(Of Int32)
            Get
                Return _gldetailno
            End Get
            Set(value As Nullable(Of Int32))
                Dim changed As Boolean = False
                ' Zero rule again: gldetailno set to 0 is stored as Nothing and the cached
                ' Gldetail is dropped if the key was set before.
                If value = Nothing Then

                ElseIf value = New Integer Then
                    value = Nothing

                End If
                value = PropertyModify("gldetailno", value)
                If value Is Nothing Then
                    If _gldetailno IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_gldetailno) Then changed = True
                End If
                If changed Then
                    ' GLDETAIL existence is checked only under the same four conditions, and a
                    ' missing row throws before any field changes.
                    If (_ddx IsNot Nothing) AndAlso (value IsNot Nothing) AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of melredor.GL.Gldetail)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("GLDETAIL #{0} Does Not Exist In Database [Gl_Image]", value))
                        End If
                    End If
                    _Gldetail = Nothing
                    _gldetailno = value
                    Me.PropertyHasChanged("gldetailno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A null key returns Nothing; otherwise it auto-loads or throws, as Aj does.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()>
        <System.Runtime.Serialization.IgnoreDataMember()>
        <System.ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Gldetail As melredor.GL.Gldetail
            Get
                If _gldetailno Is Nothing Then Return Nothing
                If _Gldetail Is Nothing Then
                    If Me.__AutoLoad Then
                        loadGldetail()
                    Else
                        Throw New Exception("Attempted to access Gldetail before calling loadGldetail [GLDETAIL]")
                    End If
                End If
                Return _Gldetail
            End Get
        End Property


        Public ReadOnly Property gldetailno_NiceID As String
            Get
                If gldetailno Is Nothing Then Return Nothing
                Return gldetailno.ToString
            End Get
        End Property
        Public Function isloadedGldetail() As Boolean
            If _Gldetail Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadGldetail()
            _Gldetail = Nothing
        End Sub
        ''' <summary>
        ''' Same flow as loadAj; the key comparison guards against a cache left from before
        ''' _FromSQLReader or _FromDictionary changed the key.
        ''' </summary>
        Public Sub loadGldetail(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadGldetail")
            End If
            If _gldetailno Is Nothing Then _Gldetail = Nothing : Exit Sub
            If _Gldetail IsNot Nothing Then
                If reload = False Then
                    If _Gldetail IsNot Nothing Then
                        If _Gldetail.__primarykey <> _gldetailno Then
                        Else
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Gldetail = ddx.LoadCached(Of melredor.GL.Gldetail)(_gldetailno)
            Else
                _Gldetail = ddx.Load(Of melredor.GL.Gldetail)(_gldetailno)
            End If
        End Sub
        ''' <summary>
        ''' Same key sync as setAj; the object is cached even when its key equals gldetailno and no
        ''' notice is raised.
        ''' </summary>
        Public Sub setGldetail(ob As melredor.GL.Gldetail)
            Dim changed As Boolean
            If isloadedGldetail() Then
                If Not Me.Gldetail Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Gldetail = ob
            If ob Is Nothing Then
                _gldetailno = Nothing
            Else
                If _gldetailno IsNot Nothing AndAlso _gldetailno = ob.__primarykey Then
                    changed = False
                Else
                    _gldetailno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                Me.PropertyHasChanged("gldetailno")
            End If
        End Sub

        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property docimgno As Nullable(Of Int32)
            Get
                Return _docimgno
            End Get
            Set(value As Nullable(Of Int32))
                Dim changed As Boolean = False
                ' docimgno follows the same zero rule; setting 0 stores Nothing.
                If value = Nothing Then

                ElseIf value = New Integer Then
                    value = Nothing

                End If
                value = PropertyModify("docimgno", value)
                If value Is Nothing Then
                    If _docimgno IsNot Nothing Then changed = True
                Else
                    If Not value.Equals(_docimgno) Then changed = True
                End If
                If changed Then
                    ' C_DOCUMENT_IMAGE existence is checked only under the same four conditions; a
                    ' missing row throws and leaves the key unchanged.
                    If (_ddx IsNot Nothing) AndAlso (value IsNot Nothing) AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of C_Document_Image)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Gl_Image]", value))
                        End If
                    End If
                    _Docimg = Nothing
                    _docimgno = value
                    Me.PropertyHasChanged("docimgno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A null key returns Nothing; otherwise it auto-loads or throws, as Aj does.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore()>
        <System.Runtime.Serialization.IgnoreDataMember()>
        <System.ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Docimg As C_Document_Image
            Get
                If _docimgno Is Nothing Then Return Nothing
                If _Docimg Is Nothing Then
                    If Me.__AutoLoad Then
                        loadDocimg()
                    Else
                        Throw New Exception("Attempted to access Docimg before calling loadDocimg [C_DOCUMENT_IMAGE]")
                    End If
                End If
                Return _Docimg
            End Get
        End Property


        Public ReadOnly Property docimgno_NiceID As String
            Get
                If docimgno Is Nothing Then Return Nothing
                Return docimgno.ToString
            End Get
        End Property
        Public Function isloadedDocimg() As Boolean
            If _Docimg Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadDocimg()
            _Docimg = Nothing
        End Sub
        ''' <summary>
        ''' Same reload and cache logic as loadAj.
        ''' </summary>
        Public Sub loadDocimg(Optional ByVal reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If Me.__AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadDocimg")
            End If
            If _docimgno Is Nothing Then _Docimg = Nothing : Exit Sub
            If _Docimg IsNot Nothing Then
                If reload = False Then
                    If _Docimg IsNot Nothing Then
                        If _Docimg.__primarykey <> _docimgno Then
                        Else
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Docimg = ddx.LoadCached(Of C_Document_Image)(_docimgno)
            Else
                _Docimg = ddx.Load(Of C_Document_Image)(_docimgno)
            End If
        End Sub
        ''' <summary>
        ''' Same key sync as setAj; passing Nothing clears docimgno and always raises "docimgno".
        ''' </summary>
        Public Sub setDocimg(ob As C_Document_Image)
            Dim changed As Boolean
            If isloadedDocimg() Then
                If Not Docimg Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            _Docimg = ob
            If ob Is Nothing Then
                _docimgno = Nothing
            Else
                If _docimgno IsNot Nothing AndAlso _docimgno = ob.__primarykey Then
                    changed = False
                Else
                    _docimgno = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then
                Me.PropertyHasChanged("docimgno")
            End If
        End Sub

        ''' <summary>
        ''' Name-to-type map passed to DDbase.SanitizeDictionary. It lists 14 names: the eight
        ''' columns plus the six related-object names, which are typed as the nullable key rather
        ''' than the object type. The capacity of 8 is only a starting size, and the dictionary
        ''' grows to hold all 14.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim ret As New Dictionary(Of String, Type)(8)
            ret("glimageno") = GetType(Int32)
            ret("ajno") = GetType(Nullable(Of Int32))
            ret("Aj") = GetType(Nullable(Of Int32))
            ret("cjno") = GetType(Nullable(Of Int32))
            ret("Cj") = GetType(Nullable(Of Int32))
            ret("bankdetailno") = GetType(Nullable(Of Int32))
            ret("Bankdetail") = GetType(Nullable(Of Int32))
            ret("banktransno") = GetType(Nullable(Of Int32))
            ret("Banktrans") = GetType(Nullable(Of Int32))
            ret("auditno") = GetType(Int32)
            ret("gldetailno") = GetType(Nullable(Of Int32))
            ret("Gldetail") = GetType(Nullable(Of Int32))
            ret("docimgno") = GetType(Nullable(Of Int32))
            ret("Docimg") = GetType(Nullable(Of Int32))
            Return ret
        End Function

        ''' <summary>
        ''' Shared so a dictionary can be cleaned before any instance exists. What is kept or
        ''' changed is decided by DDbase.SanitizeDictionary using the _Fields map.
        ''' </summary>
        Public Overloads Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Writes backing fields directly, so unlike the setters it runs no PropertyModify, no
        ''' zero-to-Nothing rule and no existence check, and raises no notice; a key of 0 stays 0.
        ''' Keys missing from dict leave their field as it was, and cached related objects are not
        ''' cleared. DBNull becomes Nothing, which is 0 for the two Int32 fields.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' sanitize defaults to False, so dict is used as given unless the caller opts in.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim _obj As Object = Nothing
            If dict.TryGetValue("glimageno", _obj) Then
                ' CType from Object uses Visual Basic conversion, so a boxed Long or a numeric
                ' string is converted to Int32 rather than rejected.
                If _obj Is DBNull.Value Then _glimageno = Nothing Else _glimageno = CType(_obj, Int32)
            End If
            If dict.TryGetValue("ajno", _obj) Then
                If _obj Is DBNull.Value Then _ajno = Nothing Else _ajno = CType(_obj, Nullable(Of Int32))
            End If
            If dict.TryGetValue("cjno", _obj) Then
                If _obj Is DBNull.Value Then _cjno = Nothing Else _cjno = CType(_obj, Nullable(Of Int32))
            End If
            If dict.TryGetValue("bankdetailno", _obj) Then
                If _obj Is DBNull.Value Then _bankdetailno = Nothing Else _bankdetailno = CType(_obj, Nullable(Of Int32))
            End If
            If dict.TryGetValue("banktransno", _obj) Then
                If _obj Is DBNull.Value Then _banktransno = Nothing Else _banktransno = CType(_obj, Nullable(Of Int32))
            End If
            If dict.TryGetValue("auditno", _obj) Then
                If _obj Is DBNull.Value Then _auditno = Nothing Else _auditno = CType(_obj, Int32)
            End If
            If dict.TryGetValue("gldetailno", _obj) Then
                If _obj Is DBNull.Value Then _gldetailno = Nothing Else _gldetailno = CType(_obj, Nullable(Of Int32))
            End If
            If dict.TryGetValue("docimgno", _obj) Then
                If _obj Is DBNull.Value Then _docimgno = Nothing Else _docimgno = CType(_obj, Nullable(Of Int32))
            End If
        End Sub

        ''' <summary>
        ''' Holds the eight stored columns only; related objects are left out. Null keys come out as
        ''' Nothing, not DBNull. _FromDictionary reads Nothing back as Nothing for the nullable keys
        ''' and as 0 for the Int32 ones, so a round trip keeps every value.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim ret As New Dictionary(Of String, Object)(8)
            ret("glimageno") = _glimageno
            ret("ajno") = _ajno
            ret("cjno") = _cjno
            ret("bankdetailno") = _bankdetailno
            ret("banktransno") = _banktransno
            ret("auditno") = _auditno
            ret("gldetailno") = _gldetailno
            ret("docimgno") = _docimgno
            Return ret
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, so only columns present in the result set
        ''' are read and the rest keep their current values. Values are read with GetInt32, so each
        ''' present column has to hold a 32-bit integer. As in _FromDictionary, fields are written
        ''' directly with no notices or existence checks.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim ord As Integer = 0
            If colidx.TryGetValue("glimageno", ord) Then
                ' A NULL primary key column becomes 0 because the field is a plain Int32.
                If reader.IsDBNull(ord) Then _glimageno = Nothing Else _glimageno = reader.GetInt32(ord)
            End If
            If colidx.TryGetValue("ajno", ord) Then
                If reader.IsDBNull(ord) Then _ajno = Nothing Else _ajno = reader.GetInt32(ord)
            End If
            If colidx.TryGetValue("cjno", ord) Then
                If reader.IsDBNull(ord) Then _cjno = Nothing Else _cjno = reader.GetInt32(ord)
            End If
            If colidx.TryGetValue("bankdetailno", ord) Then
                If reader.IsDBNull(ord) Then _bankdetailno = Nothing Else _bankdetailno = reader.GetInt32(ord)
            End If
            If colidx.TryGetValue("banktransno", ord) Then
                If reader.IsDBNull(ord) Then _banktransno = Nothing Else _banktransno = reader.GetInt32(ord)
            End If
            If colidx.TryGetValue("auditno", ord) Then
                ' auditno behaves the same way: a NULL column leaves 0 in the field.
                If reader.IsDBNull(ord) Then _auditno = Nothing Else _auditno = reader.GetInt32(ord)
            End If
            If colidx.TryGetValue("gldetailno", ord) Then
                If reader.IsDBNull(ord) Then _gldetailno = Nothing Else _gldetailno = reader.GetInt32(ord)
            End If
            If colidx.TryGetValue("docimgno", ord) Then
                If reader.IsDBNull(ord) Then _docimgno = Nothing Else _docimgno = reader.GetInt32(ord)
            End If

        End Sub

    End Class
End Namespace
