' Maps one row of the DBCRQUALIFICATION table to an object with an integer key, an integer points
' value and a text qualification of up to 40 characters. The property setters pass each new value
' through PropertyModify and call PropertyHasChanged only when the stored value really changes.
' _FromDictionary and _FromSQLReader load in bulk by writing the backing fields directly, so they
' skip both hooks and the 40-character cut. _ToDictionary returns the same three names, and
' _Fields pairs them with their types for SanitizeDictionary.
Imports melredor.DD
Namespace DD.Customer
<Serializable()> _
<Runtime.Serialization.DataContract()>
Public Class Dbcrqualification
    Inherits DDbase


    ''' <summary>
    ''' These three members are ignored by data-contract serialization, so the key travels only
    ''' once, as qualificationno.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "DBCRQUALIFICATION"
        End Get
    End Property
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object 
        Get
            Return qualificationno
        End Get
        Set(ByVal value As Object) 
            ' CInt converts the boxed key before the qualificationno setter runs, so key changes
            ' get the same change tracking as direct assignment.
            qualificationno = CInt(value)
        End Set
    End Property
    <Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "qualificationno"
        End Get
    End Property

    ''' <summary>
    ''' Gives the key as text, for example 7 becomes "7".
    ''' </summary>
    Public ReadOnly Property qualificationno_NiceID() As String
        Get
            Return qualificationno.ToString()
        End Get
    End Property
    Dim _qualificationno as Integer
    <Runtime.Serialization.DataMember()> _
    public Overridable Property qualificationno() as Integer
        Get
            Return _qualificationno
        End Get
        Set(ByVal value As Integer)
            Dim changed as boolean = False
            ' Whatever PropertyModify returns replaces the incoming value, and the comparison
            ' below uses that result.
            Dim _tmp_value as Integer = PropertyModify("qualificationno", value)
            value = _tmp_value
            ' Assigning the value already held, for example 5 over 5, leaves the field alone and
            ' skips PropertyHasChanged.
            If (_qualificationno <> value) Then
                changed = True
            End If

            If changed then
                _qualificationno = value
                PropertyHasChanged("qualificationno") 
            End If
        End Set
    End Property
    Dim _points as Integer
    <Runtime.Serialization.DataMember()> _
    public Overridable Property points() as Integer
        Get
            Return _points
        End Get
        Set(ByVal value As Integer)
            Dim changed as boolean = False
            Dim _tmp_value as Integer = PropertyModify("points", value)
            value = _tmp_value
            If (_points <> value) Then
                changed = True
            End If

            If changed then
                _points = value
                PropertyHasChanged("points") 
            End If
        End Set
    End Property
    Dim _qualification as String
    <Runtime.Serialization.DataMember()> _
    public Overridable Property qualification() as String
        Get
            Return _qualification
        End Get
        Set(ByVal value As String)
            Dim changed as boolean = False
            If (value IsNot Nothing) Then
                ' The cut happens before PropertyModify, so that call sees at most 40 characters.
                ' Because changed is set here and never reset, a cut value still raises
                ' PropertyHasChanged even if it equals the stored text.
                If (value.Length > 40) Then
                    value = value.Substring(0, 40)
                    changed = True
                End If
            End If
            Dim _tmp_value as String = PropertyModify("qualification", value)
            value = _tmp_value
            ' A stored Nothing is checked first so Equals is never called on Nothing. Nothing over
            ' Nothing is no change, while "A" followed by Nothing counts as a change.
            If (_qualification Is Nothing) Then
                If (value IsNot Nothing) Then
                    changed = True
                End If
            ElseIf Not _qualification.Equals(value) Then
                changed = True
            end If

            If changed then
                _qualification = value
                PropertyHasChanged("qualification") 
            End If
        End Set
    End Property
    Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
        ' The capacity of 3 matches the three mapped fields.
        Dim f as new System.Collections.Generic.Dictionary(Of string, system.type)(3)
        f("qualificationno") = GetType(Integer)
        f("points") = GetType(Integer)
        f("qualification") = GetType(String)
        return f
    End Function
    Public shared Function _SanitizeDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object)) As System.Collections.Generic.Dictionary(Of String, Object) 
        return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    Public overrides sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False) 
        ' With sanitize left False, the dictionary is used exactly as given.
        if sanitize then dict = _SanitizeDictionary(dict)
        dim _obj as Object = Nothing
        if dict.TryGetValue("qualificationno", _obj) then
            ' A DBNull becomes 0, or Nothing for qualification. A missing key leaves the field
            ' unchanged, so a partial dictionary updates only the fields it names.
            if _obj is DBNull.Value then 
                _qualificationno = 0
            else
                ' CType converts compatible values, so a Long 12 or the string "12" both load as
                ' 12.
                _qualificationno = CType(_obj, Integer)
            end if
        end if
        if dict.TryGetValue("points", _obj) then
            if _obj is DBNull.Value then 
                _points = 0
            else
                _points = CType(_obj, Integer)
            end if
        end if
        if dict.TryGetValue("qualification", _obj) then
            if _obj is DBNull.Value then 
                _qualification = Nothing
            else
                _qualification = CType(_obj, String)
            end if
        end if
    End Sub

    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object) 
        Dim d as new System.Collections.Generic.Dictionary(Of string, object)(3)
        ' Values are boxed, and a missing qualification is written as Nothing, not DBNull.
        d("qualificationno") = _qualificationno
        d("points") = _points
        d("qualification") = _qualification
        return d
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, and names absent from it are skipped. GetInt32
    ''' and GetString read typed values, so each column must hold the matching type. Like
    ''' _FromDictionary, this bypasses the setters and their change tracking.
    ''' </summary>
    Public overrides sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer)) 
        dim _idx as Integer = 0
        if colidx.TryGetValue("qualificationno", _idx) then
            if reader.IsDBNull(_idx) then 
                _qualificationno = 0
            else
                _qualificationno = reader.GetInt32(_idx)
            end if
        end if
        if colidx.TryGetValue("points", _idx) then
            if reader.IsDBNull(_idx) then 
                _points = 0
            else
                _points = reader.GetInt32(_idx)
            end if
        end if
        if colidx.TryGetValue("qualification", _idx) then
            if reader.IsDBNull(_idx) then 
                _qualification = Nothing
            else
                _qualification = reader.GetString(_idx)
            end if
        end if
    End Sub
End Class
End Namespace
