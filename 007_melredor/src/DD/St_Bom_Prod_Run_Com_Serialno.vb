' Maps one row of table ST_BOM_PROD_RUN_COM_SERIALNO, which holds an integer primary key, an
' optional key of an ST_BOM_PRODUCTION_RUN_COMPONENT row and a serial number of at most 255
' characters. Rows are filled by _FromSQLReader or _FromDictionary, which write the backing fields
' directly. Edits go through the property setters, which pass each value through PropertyModify
' and report real changes through PropertyHasChanged. The linked component object is loaded lazily
' through the context held in _ddx and kept in step with its key: assigning the key drops the
' loaded object, and setProdruncomponent assigns both at once.
Imports melredor.DD.Stock
Namespace DD
Namespace Stock
<Serializable()> _
<System.Runtime.Serialization.DataContract()> _
Public Class St_Bom_Prod_Run_Com_Serialno
    Inherits DDbase


Private _prodruncomserno As Integer

    <System.Runtime.Serialization.DataMember()> _
Public Overridable Property prodruncomserno() As Integer
        Get
            Return Me._prodruncomserno
        End Get
        Set(value As Integer)
            ' Notification fires only when the value returned by PropertyModify differs from the
            ' stored one, so assigning the current value again is silent.
            Dim changed As Boolean = False
            value = Me.PropertyModify("prodruncomserno", value)
            If Me._prodruncomserno <> value Then changed = True
            If changed Then
                Me._prodruncomserno = value
                Me.PropertyHasChanged("prodruncomserno")
            End If
        End Set
    End Property


Private _prodruncomponentno As Nullable(Of Integer)

    <System.Runtime.Serialization.DataMember()> _
Public Overridable Property prodruncomponentno() As Nullable(Of Integer)
        Get
            Return Me._prodruncomponentno
        End Get
        Set(value As Nullable(Of Integer))
            ' Zero means no link, so assigning 0 stores Nothing. A Nothing input compares as
            ' unknown here, so it skips this branch and stays Nothing.
            If value = 0 Then
                value = DirectCast(Nothing, Nullable(Of Integer))
            End If
            Dim changed As Boolean = False
            value = Me.PropertyModify("prodruncomponentno", value)
            If value Is Nothing Then
                If Me._prodruncomponentno IsNot Nothing Then changed = True
            Else
                If Not value.Equals(Me._prodruncomponentno) Then changed = True
            End If
            If changed Then
                ' The existence check runs only when a context is attached, the key is not null,
                ' the context is not loading and __checkForeignExists is set. If the row is
                ' missing, the exception leaves both the key and the loaded object as they were.
                If Not Me._ddx Is Nothing AndAlso Not (value Is Nothing) AndAlso (Not Me._ddx._loading And Me.__checkForeignExists) Then
                    If Me._ddx.[Exists](Of St_Bom_Production_Run_Component)(value) = False Then
                        Throw New DatabaseNotFoundException(String.Format("ST_BOM_PRODUCTION_RUN_COMPONENT #{0} Does Not Exist In Database [St_Bom_Prod_Run_Com_Serialno]", value))
                    End If
                End If
                ' Dropping the loaded object makes the next read of Prodruncomponent fetch the row
                ' for the new key instead of returning the old one.
                Me._Prodruncomponent = Nothing
                Me._prodruncomponentno = value
                Me.PropertyHasChanged("prodruncomponentno")
            End If
        End Set
    End Property


Private _Prodruncomponent As Global.melredor.Stock.St_Bom_Production_Run_Component = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Prodruncomponent() As Global.melredor.Stock.St_Bom_Production_Run_Component
        Get
            ' With no key the getter returns Nothing without touching the context. With a key but
            ' no loaded object, it loads on demand when __AutoLoad is set and throws otherwise.
            If Me._prodruncomponentno Is Nothing Then Return Nothing
            If Me._Prodruncomponent Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadProdruncomponent()
                Else
                    Throw New Exception("Attempted to access Prodruncomponent before calling loadProdruncomponent [ST_BOM_PRODUCTION_RUN_COMPONENT]")
                End If
            End If
            Return Me._Prodruncomponent
        End Get
    End Property


    Public ReadOnly Property prodruncomponentno_NiceID() As String
        Get
            If Me.prodruncomponentno Is Nothing Then Return Nothing
            Return CType(Me.prodruncomponentno, Nullable(Of Integer)).ToString
        End Get
    End Property

    Public Function isloadedProdruncomponent() As Boolean
        If Me._Prodruncomponent Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadProdruncomponent()
        Me._Prodruncomponent = Nothing
    End Sub

    Public Sub loadProdruncomponent(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            ' With __AutoLoad set and no context, the method returns quietly, so the
            ' Prodruncomponent getter then yields Nothing instead of failing.
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadProdruncomponent")
            End If
        End If
        If Me._prodruncomponentno Is Nothing Then
            Me._Prodruncomponent = Nothing
            Exit Sub
        End If
        ' Without reload, a loaded object whose primary key equals the stored key is kept, so
        ' repeated calls do no database read.
        If Not Me._Prodruncomponent Is Nothing AndAlso Not reload Then
            If Me._Prodruncomponent Is Nothing OrElse CType(Me._Prodruncomponent, St_Bom_Production_Run_Component).__primarykey = Me._prodruncomponentno Then Exit Sub
        End If
        ' cached picks LoadCached over Load. Either result replaces the loaded object.
        If cached Then
            Me._Prodruncomponent = ddx.LoadCached(Of Global.melredor.Stock.St_Bom_Production_Run_Component)(Me._prodruncomponentno)
        Else
            Me._Prodruncomponent = ddx.Load(Of Global.melredor.Stock.St_Bom_Production_Run_Component)(Me._prodruncomponentno)
        End If
    End Sub

    ''' <summary>
    ''' Sets object and key together without the existence check or PropertyModify. With key 5 and
    ''' an object keyed 5, no notification fires. With an object keyed 7, the key becomes 7 and
    ''' prodruncomponentno is reported changed. Passing Nothing clears the key and always reports a
    ''' change.
    ''' </summary>
    Public Sub setProdruncomponent(ob As Global.melredor.Stock.St_Bom_Production_Run_Component)
        Dim changed As Boolean
        If Me.isloadedProdruncomponent Then
            If Me.Prodruncomponent IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If

        Me._Prodruncomponent = ob
        If ob Is Nothing Then
            Me._prodruncomponentno = DirectCast(Nothing, Nullable(Of Integer))
        ElseIf Not (Me._prodruncomponentno Is Nothing) AndAlso Me._prodruncomponentno = ob.__primarykey Then
            changed = False
        Else
            Me._prodruncomponentno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then Me.PropertyHasChanged("prodruncomponentno")
    End Sub


Private _serial_number As String

    <System.Runtime.Serialization.DataMember()> _
Public Overridable Property serial_number() As String
        Get
            Return Me._serial_number
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Truncation happens before PropertyModify and counts as a change by itself. A
            ' 300-character value is cut to its first 255 characters and always raises
            ' notification.
            If Not value Is Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                changed = True
            End If
            value = Me.PropertyModify("serial_number", value)
            If value Is Nothing Then
                If Me._serial_number IsNot Nothing Then changed = True
            Else
                If Not value.Equals(Me._serial_number) Then changed = True
            End If
            If changed Then
                Me._serial_number = value
                Me.PropertyHasChanged("serial_number")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Holds the field names and types handed to DDbase.SanitizeDictionary. Besides the three
    ''' columns, it lists the navigation name Prodruncomponent.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim rt As New Dictionary(Of String, System.Type)(3)
        rt("prodruncomserno") = GetType(Integer)
        rt("prodruncomponentno") = GetType(Nullable(Of Integer))
        rt("Prodruncomponent") = GetType(Nullable(Of Integer))
        rt("serial_number") = GetType(String)
        Return rt
    End Function

    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes the backing fields directly, so no setter rule applies: no zero-to-Nothing mapping,
    ''' no existence check, no truncation and no notification. DBNull becomes Nothing, which for the
    ''' non-nullable key means 0. Keys absent from dict leave their fields unchanged.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim tmp As Object = Nothing
        If dict.TryGetValue("prodruncomserno", tmp) Then
            If tmp Is DBNull.Value Then
                Me._prodruncomserno = Nothing
            Else
                Me._prodruncomserno = tmp
            End If
        End If
        If dict.TryGetValue("prodruncomponentno", tmp) Then
            If tmp Is DBNull.Value Then
                Me._prodruncomponentno = Nothing
            Else
                Me._prodruncomponentno = tmp
            End If
        End If
        If dict.TryGetValue("serial_number", tmp) Then
            If tmp Is DBNull.Value Then
                Me._serial_number = Nothing
            Else
                Me._serial_number = tmp
            End If
        End If
    End Sub
''' <summary>
''' Returns the raw field values keyed by column name. A missing link or serial number appears as
''' Nothing, not DBNull.
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(3)
        dict("prodruncomserno") = Me._prodruncomserno
        dict("prodruncomponentno") = Me._prodruncomponentno
        dict("serial_number") = Me._serial_number
        Return dict
    End Function


''' <summary>
''' Reads only the columns that colidx maps to an ordinal and leaves the other fields unchanged. A
''' database null becomes Nothing, which for prodruncomserno is 0.
''' </summary>
Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("prodruncomserno", i) Then
            If reader.IsDBNull(i) Then
                Me._prodruncomserno = Nothing
            Else
                Me._prodruncomserno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("prodruncomponentno", i) Then
            If reader.IsDBNull(i) Then
                Me._prodruncomponentno = Nothing
            Else
                Me._prodruncomponentno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("serial_number", i) Then
            If reader.IsDBNull(i) Then
                Me._serial_number = Nothing
            Else
                Me._serial_number = reader.GetString(i)
            End If
        End If
    End Sub


    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "ST_BOM_PROD_RUN_COM_SERIALNO"
        End Get
    End Property


    ''' <summary>
    ''' The setter goes through the prodruncomserno property, so the value is converted with CInt
    ''' and raises notification when it changes.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Me.prodruncomserno
        End Get
        Set(value As Object)
            Me.prodruncomserno = CInt(value)
        End Set
    End Property


    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "prodruncomserno"
        End Get
    End Property

    Public ReadOnly Property prodruncomserno_NiceID() As String
        Get
            Return Me.prodruncomserno.ToString
        End Get
    End Property

End Class
End Namespace
End Namespace
