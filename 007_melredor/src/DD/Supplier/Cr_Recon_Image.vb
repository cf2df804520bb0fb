' Represents one CR_RECON_IMAGE record, which links a reconciliation record to a document image
' through two nullable integer foreign keys. Each key setter turns 0 into Nothing and passes the
' value through PropertyModify. Only on a real change does it check that the referenced row
' exists, clear the cached related object and raise PropertyHasChanged. Related objects are
' fetched lazily through the context in _ddx, either on first read when __AutoLoad is set or by an
' explicit load call, and the set methods assign an object and its key together. Rows enter
' through _FromSQLReader or _FromDictionary, which write the backing fields directly, and leave
' through _ToDictionary.
Imports melredor.Supplier
Imports melredor.Common

Namespace DD.Supplier

    <Serializable()>
    <Global.System.Runtime.Serialization.DataContractAttribute()> _
    Public Class Cr_Recon_Image
        Inherits DDbase
        Public Sub New()
        End Sub

        <Global.System.Runtime.Serialization.IgnoreDataMemberAttribute()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                ' Names the table whose columns this class holds; it is excluded from
                ' serialization, so it never travels as a data member.
                Return "CR_RECON_IMAGE"
            End Get
        End Property

        ''' <summary>
        ''' Reads and writes go through crreconimageno, so setting the key this way still runs
        ''' PropertyModify and change notification.
        ''' </summary>
        <Global.System.Runtime.Serialization.IgnoreDataMemberAttribute()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return Me.crreconimageno
            End Get
            Set(value As Object)
                crreconimageno = value
            End Set
        End Property

        <Global.System.Runtime.Serialization.IgnoreDataMemberAttribute()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "crreconimageno"
            End Get
        End Property

        ''' <summary>
        ''' Holds 0 until a value is set or read in, so 0 also stands for a record without a key.
        ''' </summary>
        Dim _crreconimageno As Integer
        ' Database columns

        ReadOnly Property crreconimageno_NiceID() As String
            Get
                ' The key is never Nothing, so a new record yields "0" rather than Nothing.
                Return Me.crreconimageno.ToString()
            End Get
        End Property


        <Global.System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property crreconimageno() As Integer
            Get
                Return _crreconimageno
            End Get
            Set(value As Integer)
                ' Unlike the foreign keys, 0 is kept as a real value here and no existence check
                ' is made; notification fires only when PropertyModify's result differs from the
                ' stored key.
                Dim _changed As Boolean = False

                value = PropertyModify("crreconimageno", value)
                If _crreconimageno <> value Then
                    _changed = True
                End If

                If _changed Then
                    _crreconimageno = value
                    PropertyHasChanged("crreconimageno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nothing means the image is linked to no reconciliation record.
        ''' </summary>
        Dim _cr_reconno As Nullable(Of Integer)

        <Global.System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property cr_reconno() As Nullable(Of Integer)
            Get
                Return _cr_reconno
            End Get
            Set(value As Nullable(Of Integer))
                Dim _changed As Boolean = False
                ' Assigning 0 stores Nothing, so 0 and Nothing both mean no link. A Nothing value
                ' compares to 0 as Nothing, which If treats as False, so it passes through
                ' unchanged.
                If (value = 0) Then value = Nothing
                ' PropertyModify may replace the value after normalisation, so the change test
                ' below runs on its result.
                value = PropertyModify("cr_reconno", value)

                ' Three cases count as a change: 5 to 7, Nothing to 5, and 5 to Nothing. Equal
                ' values, or Nothing to Nothing, leave _changed False and raise no notification.
                If Not value Is Nothing Then
                    If Not _cr_reconno Is Nothing Then
                        If value <> _cr_reconno Then
                            _changed = True
                        End If
                    Else
                        _changed = True
                    End If
                Else
                    If Not _cr_reconno Is Nothing Then
                        _changed = True
                    End If
                End If

                If _changed Then
                    If Not _ddx Is Nothing Then
                        ' The lookup is skipped when no context is attached, when the new value is
                        ' Nothing, while the context is loading, or when __checkForeignExists is
                        ' off.
                        If Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                            ' The exception is thrown before any field is written, so the old key
                            ' and cached object survive a failed assignment.
                            If Not _ddx.Exists(Of melredor.Supplier.Cr_Recon)(value) Then
                                Throw New DatabaseNotFoundException(String.Format("CR_RECON #{0} Does Not Exist In Database [Cr_Recon_Image]", value))
                            End If
                        End If
                    End If

                    ' Dropping the cached object makes the next Cr_Recon read fetch the row for
                    ' the new key, not the old one.
                    _Cr_Recon = Nothing
                    _cr_reconno = value
                    PropertyHasChanged("cr_reconno")
                End If
            End Set
        End Property


        Dim _Cr_Recon As melredor.Supplier.Cr_Recon = Nothing

        <System.ComponentModel.Browsable(True)>
        <Global.Newtonsoft.Json.JsonIgnoreAttribute()>
        <Global.System.Runtime.Serialization.IgnoreDataMemberAttribute()> _
        Public Overridable ReadOnly Property Cr_Recon() As melredor.Supplier.Cr_Recon
            Get
                ' With no key the getter returns Nothing even if an object is cached. When
                ' auto-loading with no context attached, loadCr_Recon returns silently and the
                ' getter also yields Nothing.
                If _cr_reconno Is Nothing Then
                    Return Nothing
                End If
                If _Cr_Recon Is Nothing Then
                    If __AutoLoad Then
                        loadCr_Recon()
                    Else
                        Throw New Exception("Attempted to access Cr_Recon before calling loadCr_Recon [CR_RECON]")
                    End If
                End If
                Return _Cr_Recon
            End Get
        End Property

        ReadOnly Property cr_reconno_NiceID() As String
            Get
                ' Returns Nothing rather than an empty string when there is no link.
                If cr_reconno Is Nothing Then Return Nothing
                Return cr_reconno.ToString()
            End Get
        End Property

        Function isloadedCr_Recon() As Boolean
            ' Reports only that an object is cached, not that it matches the current key.
            If _Cr_Recon Is Nothing Then Return False
            Return True
        End Function
        Sub unloadCr_Recon()
            _Cr_Recon = Nothing
        End Sub
        ''' <summary>
        ''' Checks run in order: a missing context throws only when auto-load is off, and a missing
        ''' key clears the cache. Without reload, a cached object whose key equals the current key
        ''' is kept without a query. Otherwise cached chooses LoadCached over Load.
        ''' </summary>
        Sub loadCr_Recon(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If Not __AutoLoad Then
                    Throw New Exception("_ddx DataContext not set - loadCr_Recon")
                End If
                Exit Sub
            End If

            If _cr_reconno Is Nothing Then
                _Cr_Recon = Nothing
                Exit Sub
            End If

            If Not _Cr_Recon Is Nothing Then
                If reload = False Then
                    If Not _Cr_Recon Is Nothing Then
                        If _Cr_Recon.__primarykey = _cr_reconno Then Exit Sub
                    End If
                End If
            End If

            If cached = True Then
                _Cr_Recon = ddx.LoadCached(Of melredor.Supplier.Cr_Recon)(_cr_reconno)
            Else
                _Cr_Recon = ddx.Load(Of melredor.Supplier.Cr_Recon)(_cr_reconno)
            End If
        End Sub

        ''' <summary>
        ''' Sets object and key together, with no PropertyModify call and no existence check.
        ''' </summary>
        Sub setCr_Recon(ob As melredor.Supplier.Cr_Recon)
            Dim _changed As Boolean
            If isloadedCr_Recon() Then
                ' Reading Cr_Recon goes through the getter, which returns Nothing when the current
                ' key is Nothing.
                If Not Cr_Recon Is ob Then
                    _changed = True
                Else
                    _changed = False
                End If
            Else
                _changed = True
            End If

            _Cr_Recon = ob
            If ob Is Nothing Then
                _cr_reconno = Nothing
            Else
                ' When ob is given, only the keys decide notification. With current key 5, an ob
                ' keyed 5 raises none, while an ob keyed 7 stores 7 and notifies.
                If Not _cr_reconno Is Nothing Then
                    If _cr_reconno = ob.__primarykey Then
                        _changed = False
                    Else
                        ' The object's key arrives as Object and is converted to Integer here.
                        _cr_reconno = Convert.ToInt32(ob.__primarykey)
                        _changed = True
                    End If
                Else
                    _cr_reconno = Convert.ToInt32(ob.__primarykey)
                    _changed = True
                End If
            End If

            If _changed Then
                PropertyHasChanged("cr_reconno")
            End If
        End Sub

        ''' <summary>
        ''' Nothing means no document image is linked; it follows the same rules as _cr_reconno.
        ''' </summary>
        Dim _docimgno As Nullable(Of Integer)

        <Global.System.Runtime.Serialization.DataMemberAttribute()> _
        Public Overridable Property docimgno() As Nullable(Of Integer)
            Get
                Return _docimgno
            End Get
            Set(value As Nullable(Of Integer))
                Dim _changed As Boolean = False
                ' As with cr_reconno, assigning 0 stores Nothing.
                If (value = 0) Then value = Nothing
                value = PropertyModify("docimgno", value)

                If Not value Is Nothing Then
                    If Not _docimgno Is Nothing Then
                        If value <> _docimgno Then
                            _changed = True
                        End If
                    Else
                        _changed = True
                    End If
                Else
                    If Not _docimgno Is Nothing Then
                        _changed = True
                    End If
                End If

                If _changed Then
                    If Not _ddx Is Nothing Then
                        If Not value Is Nothing AndAlso Not _ddx._loading And __checkForeignExists Then
                            ' Existence is checked against C_Document_Image, under the same skip
                            ' conditions as the reconciliation link.
                            If Not _ddx.Exists(Of melredor.Common.C_Document_Image)(value) Then
                                Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Cr_Recon_Image]", value))
                            End If
                        End If
                    End If

                    ' Clearing the cache forces Docimg to reload for the new key.
                    _Docimg = Nothing
                    _docimgno = value
                    PropertyHasChanged("docimgno")
                End If
            End Set
        End Property


        Dim _Docimg As melredor.Common.C_Document_Image = Nothing

        <System.ComponentModel.Browsable(True)>
        <Global.Newtonsoft.Json.JsonIgnoreAttribute()>
        <Global.System.Runtime.Serialization.IgnoreDataMemberAttribute()> _
        Public Overridable ReadOnly Property Docimg() As melredor.Common.C_Document_Image
            Get
                ' Returns Nothing with no key, loads on demand under __AutoLoad, and otherwise
                ' throws if loadDocimg has not been called.
                If _docimgno Is Nothing Then
                    Return Nothing
                End If
                If _Docimg Is Nothing Then
                    If __AutoLoad Then
                        loadDocimg()
                    Else
                        Throw New Exception("Attempted to access Docimg before calling loadDocimg [C_DOCUMENT_IMAGE]")
                    End If
                End If
                Return _Docimg
            End Get
        End Property

        ReadOnly Property docimgno_NiceID() As String
            Get
                If docimgno Is Nothing Then Return Nothing
                Return docimgno.ToString()
            End Get
        End Property

        Function isloadedDocimg() As Boolean
            If _Docimg Is Nothing Then Return False
            Return True
        End Function
        Sub unloadDocimg()
            _Docimg = Nothing
        End Sub
        ''' <summary>
        ''' Same sequence as loadCr_Recon: context check, then key check, then reuse of a matching
        ''' cached object unless reload is set.
        ''' </summary>
        Sub loadDocimg(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx As MelreDorContext = _ddx
            If ddx Is Nothing Then
                If Not __AutoLoad Then
                    Throw New Exception("_ddx DataContext not set - loadDocimg")
                End If
                Exit Sub
            End If

            If _docimgno Is Nothing Then
                _Docimg = Nothing
                Exit Sub
            End If

            If Not _Docimg Is Nothing Then
                If reload = False Then
                    If Not _Docimg Is Nothing Then
                        If _Docimg.__primarykey = _docimgno Then Exit Sub
                    End If
                End If
            End If

            If cached = True Then
                _Docimg = ddx.LoadCached(Of melredor.Common.C_Document_Image)(_docimgno)
            Else
                _Docimg = ddx.Load(Of melredor.Common.C_Document_Image)(_docimgno)
            End If
        End Sub

        ''' <summary>
        ''' Same pairing as setCr_Recon: the cached image and docimgno change together, and
        ''' notification follows the key comparison when ob is given.
        ''' </summary>
        Sub setDocimg(ob As melredor.Common.C_Document_Image)
            Dim _changed As Boolean
            If isloadedDocimg() Then
                If Not Docimg Is ob Then
                    _changed = True
                Else
                    _changed = False
                End If
            Else
                _changed = True
            End If

            _Docimg = ob
            If ob Is Nothing Then
                _docimgno = Nothing
            Else
                If Not _docimgno Is Nothing Then
                    If _docimgno = ob.__primarykey Then
                        _changed = False
                    Else
                        _docimgno = Convert.ToInt32(ob.__primarykey)
                        _changed = True
                    End If
                Else
                    _docimgno = Convert.ToInt32(ob.__primarykey)
                    _changed = True
                End If
            End If

            If _changed Then
                PropertyHasChanged("docimgno")
            End If
        End Sub


        ''' <summary>
        ''' Maps accepted dictionary names to types for sanitizing. The navigation names Cr_Recon
        ''' and Docimg are listed with nullable integer types, giving five entries against an
        ''' initial capacity hint of 3.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim d As New Dictionary(Of String, Type)(3)

            d("crreconimageno") = GetType(Integer)
            d("cr_reconno") = GetType(Nullable(Of Integer))
            d("Cr_Recon") = GetType(Nullable(Of Integer))
            d("docimgno") = GetType(Nullable(Of Integer))
            d("Docimg") = GetType(Nullable(Of Integer))

            Return d
        End Function


        ''' <summary>
        ''' Shadows the base member of the same name and hands this class's field map to the base
        ''' SanitizeDictionary.
        ''' </summary>
        Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Writes backing fields directly, bypassing PropertyModify, 0-to-Nothing normalisation,
        ''' existence checks and change notification; cached related objects are not cleared. Absent
        ''' names leave their fields untouched.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize = True Then dict = _SanitizeDictionary(dict)
            Dim outp As Object = Nothing
            If dict.TryGetValue("crreconimageno", outp) Then
                If outp Is DBNull.Value Then
                    ' DBNull maps to 0 for the key but to Nothing for the foreign keys.
                    _crreconimageno = 0
                Else
                    _crreconimageno = outp
                End If
            End If
            If dict.TryGetValue("cr_reconno", outp) Then
                If outp Is DBNull.Value Then
                    _cr_reconno = Nothing
                Else
                    ' A stored 0 is kept here, unlike in the property setter, which would turn it
                    ' into Nothing.
                    _cr_reconno = outp
                End If
            End If
            If dict.TryGetValue("docimgno", outp) Then
                If outp Is DBNull.Value Then
                    _docimgno = Nothing
                Else
                    _docimgno = outp
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only the three column values are written, and a missing link appears as Nothing, not
        ''' DBNull.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(3)

            dict("crreconimageno") = _crreconimageno
            dict("cr_reconno") = _cr_reconno
            dict("docimgno") = _docimgno

            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, and any column not in it is skipped, so a
        ''' partial select leaves those fields as they were. GetInt32 expects each value to be a
        ''' 32-bit integer column.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("crreconimageno", idx) Then
                If reader.IsDBNull(idx) Then
                    _crreconimageno = 0
                Else
                    _crreconimageno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("cr_reconno", idx) Then
                If reader.IsDBNull(idx) Then
                    _cr_reconno = Nothing
                Else
                    _cr_reconno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("docimgno", idx) Then
                If reader.IsDBNull(idx) Then
                    _docimgno = Nothing
                Else
                    _docimgno = reader.GetInt32(idx)
                End If
            End If
        End Sub


    End Class


End Namespace
