' Maps one row of table ST_BOM_PROD_RUN_SALESORDER, which holds an integer primary key and two
' optional keys: one of an ST_BOM_PRODUCTION_RUN row and one of a QU_SALES_ORDER row. Rows are
' filled by _FromSQLReader or _FromDictionary, which write the backing fields directly. Edits go
' through the setters, which pass each value through PropertyModify and report real changes
' through PropertyHasChanged. Each key has an object that is loaded lazily through the context in
' _ddx. Assigning a key drops its loaded object, each set method assigns object and key together,
' and the two links never affect each other.
Imports melredor.DD.Quote
Namespace DD
Namespace Stock
<Serializable()> _
<System.Runtime.Serialization.DataContract()> _
Public Class St_Bom_Prod_Run_Salesorder
    Inherits DDbase


Private _prodrunsalesorderno As Integer

    <System.Runtime.Serialization.DataMember()> _
Public Overridable Property prodrunsalesorderno() As Integer
        Get
            Return Me._prodrunsalesorderno
        End Get
        Set(value As Integer)
            ' The key is stored and reported only when PropertyModify's result differs from the
            ' current value. Assigning the same number twice notifies once.
            Dim changed As Boolean = False
            value = Me.PropertyModify("prodrunsalesorderno", value)
            If Me._prodrunsalesorderno <> value Then changed = True
            If changed Then
                Me._prodrunsalesorderno = value
                Me.PropertyHasChanged("prodrunsalesorderno")
            End If
        End Set
    End Property


Private _prodrunno As Nullable(Of Integer)

    <System.Runtime.Serialization.DataMember()> _
Public Overridable Property prodrunno() As Nullable(Of Integer)
        Get
            Return Me._prodrunno
        End Get
        Set(value As Nullable(Of Integer))
            ' Zero means no run. For example, prodrunno = 0 stores Nothing, and if a run key was
            ' set before, it reports prodrunno as changed.
            If value = 0 Then
                value = DirectCast(Nothing, Nullable(Of Integer))
            End If
            Dim changed As Boolean = False
            value = Me.PropertyModify("prodrunno", value)
            If value Is Nothing Then
                If Me._prodrunno IsNot Nothing Then changed = True
            Else
                If Not value.Equals(Me._prodrunno) Then changed = True
            End If
            If changed Then
                ' If a context is attached, it is not loading and __checkForeignExists is set,
                ' assigning 42 when no run 42 exists throws DatabaseNotFoundException and keeps
                ' the old key and object. While loading, or with checks off, any number is
                ' accepted.
                If Not Me._ddx Is Nothing AndAlso Not (value Is Nothing) AndAlso (Not Me._ddx._loading And Me.__checkForeignExists) Then
                    If Me._ddx.[Exists](Of St_Bom_Production_Run)(value) = False Then
                        Throw New DatabaseNotFoundException(String.Format("ST_BOM_PRODUCTION_RUN #{0} Does Not Exist In Database [St_Bom_Prod_Run_Salesorder]", value))
                    End If
                End If
                ' The loaded run is cleared before the new key is stored, so Prodrun never returns
                ' an object for a previous key.
                Me._Prodrun = Nothing
                Me._prodrunno = value
                Me.PropertyHasChanged("prodrunno")
            End If
        End Set
    End Property


Private _Prodrun As Global.melredor.Stock.St_Bom_Production_Run = Nothing

    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    <System.Runtime.Serialization.IgnoreDataMember()> _
Public Overridable ReadOnly Property Prodrun() As Global.melredor.Stock.St_Bom_Production_Run
        Get
            ' Returns Nothing when there is no key. Otherwise it loads on first access if
            ' __AutoLoad is set and throws if it is not, so callers without auto-load must call
            ' loadProdrun first.
            If Me._prodrunno Is Nothing Then Return Nothing
            If Me._Prodrun Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadProdrun()
                Else
                    Throw New Exception("Attempted to access Prodrun before calling loadProdrun [ST_BOM_PRODUCTION_RUN]")
                End If
            End If
            Return Me._Prodrun
        End Get
    End Property


    Public ReadOnly Property prodrunno_NiceID() As String
        Get
            If Me.prodrunno Is Nothing Then Return Nothing
            Return CType(Me.prodrunno, Nullable(Of Integer)).ToString
        End Get
    End Property

    Public Function isloadedProdrun() As Boolean
        If Me._Prodrun Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadProdrun()
        Me._Prodrun = Nothing
    End Sub

    Public Sub loadProdrun(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            ' Under auto-load, a missing context ends the load quietly, and Prodrun then returns
            ' Nothing.
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadProdrun")
            End If
        End If
        If Me._prodrunno Is Nothing Then
            Me._Prodrun = Nothing
            Exit Sub
        End If
        ' A loaded run whose primary key matches prodrunno is reused unless reload is passed.
        ' After a key change the object was already cleared, so a fresh load happens.
        If Not Me._Prodrun Is Nothing AndAlso Not reload Then
            If Me._Prodrun Is Nothing OrElse CType(Me._Prodrun, St_Bom_Production_Run).__primarykey = Me._prodrunno Then Exit Sub
        End If
        ' cached chooses LoadCached, otherwise Load is used. The result replaces _Prodrun whatever
        ' it is.
        If cached Then
            Me._Prodrun = ddx.LoadCached(Of Global.melredor.Stock.St_Bom_Production_Run)(Me._prodrunno)
        Else
            Me._Prodrun = ddx.Load(Of Global.melredor.Stock.St_Bom_Production_Run)(Me._prodrunno)
        End If
    End Sub

    ''' <summary>
    ''' Bypasses PropertyModify and the existence check. With a loaded run A keyed 3, passing A
    ''' again reports nothing. Passing a different object B also keyed 3 replaces A with B silently,
    ''' because the key is unchanged. Passing an object keyed 8 sets the key to 8 and reports
    ''' prodrunno.
    ''' </summary>
    Public Sub setProdrun(ob As Global.melredor.Stock.St_Bom_Production_Run)
        Dim changed As Boolean
        If Me.isloadedProdrun Then
            If Me.Prodrun IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If

        Me._Prodrun = ob
        If ob Is Nothing Then
            Me._prodrunno = DirectCast(Nothing, Nullable(Of Integer))
        ElseIf Not (Me._prodrunno Is Nothing) AndAlso Me._prodrunno = ob.__primarykey Then
            changed = False
        Else
            ' The key comes from the object's Object-typed __primarykey through Convert.ToInt32.
            Me._prodrunno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then Me.PropertyHasChanged("prodrunno")
    End Sub


Private _salesorderno As Nullable(Of Integer)

    <System.Runtime.Serialization.DataMember()> _
Public Overridable Property salesorderno() As Nullable(Of Integer)
        Get
            Return Me._salesorderno
        End Get
        Set(value As Nullable(Of Integer))
            ' As with the run key, 0 is stored as Nothing, so a sales order key of 0 cannot be
            ' held.
            If value = 0 Then
                value = DirectCast(Nothing, Nullable(Of Integer))
            End If
            Dim changed As Boolean = False
            value = Me.PropertyModify("salesorderno", value)
            If value Is Nothing Then
                If Me._salesorderno IsNot Nothing Then changed = True
            Else
                If Not value.Equals(Me._salesorderno) Then changed = True
            End If
            If changed Then
                ' The existence check targets Qu_Sales_Order under the same conditions as the run
                ' key. A failure throws before anything is stored.
                If Not Me._ddx Is Nothing AndAlso Not (value Is Nothing) AndAlso (Not Me._ddx._loading And Me.__checkForeignExists) Then
                    If Me._ddx.[Exists](Of Qu_Sales_Order)(value) = False Then
                        Throw New DatabaseNotFoundException(String.Format("QU_SALES_ORDER #{0} Does Not Exist In Database [St_Bom_Prod_Run_Salesorder]", value))
                    End If
                End If
                ' Clearing the loaded sales order first keeps the object and key consistent after
                ' the change.
                Me._Salesorder = Nothing
                Me._salesorderno = value
                Me.PropertyHasChanged("salesorderno")
            End If
        End Set
    End Property


Private _Salesorder As Global.melredor.Quote.Qu_Sales_Order = Nothing

    <System.Runtime.Serialization.IgnoreDataMember()> _
    <Newtonsoft.Json.JsonIgnore()> _
    <System.ComponentModel.Browsable(True)> _
    Public Overridable ReadOnly Property Salesorder() As Global.melredor.Quote.Qu_Sales_Order
        Get
            ' No key gives Nothing. A key with nothing loaded either auto-loads or throws,
            ' depending on __AutoLoad.
            If Me._salesorderno Is Nothing Then Return Nothing
            If Me._Salesorder Is Nothing Then
                If Me.__AutoLoad Then
                    Me.loadSalesorder()
                Else
                    Throw New Exception("Attempted to access Salesorder before calling loadSalesorder [QU_SALES_ORDER]")
                End If
            End If
            Return Me._Salesorder
        End Get
    End Property


    Public ReadOnly Property salesorderno_NiceID() As String
        Get
            If Me.salesorderno Is Nothing Then Return Nothing
            Return CType(Me.salesorderno, Nullable(Of Integer)).ToString
        End Get
    End Property

    Public Function isloadedSalesorder() As Boolean
        If Me._Salesorder Is Nothing Then Return False
        Return True
    End Function

    Public Sub unloadSalesorder()
        Me._Salesorder = Nothing
    End Sub

    Public Sub loadSalesorder(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad Then
                Exit Sub
            Else
                Throw New Exception("_ddx DataContext not set - loadSalesorder")
            End If
        End If
        If Me._salesorderno Is Nothing Then
            Me._Salesorder = Nothing
            Exit Sub
        End If
        ' The loaded order is kept when its primary key still equals salesorderno and reload is
        ' false. Otherwise it is fetched through Load or LoadCached.
        If Not Me._Salesorder Is Nothing AndAlso Not reload Then
            If Me._Salesorder Is Nothing OrElse CType(Me._Salesorder, MelreDor.DD.Quote.Qu_Sales_Order).__primarykey = Me._salesorderno Then Exit Sub
        End If
        If cached Then
            Me._Salesorder = ddx.LoadCached(Of Global.melredor.Quote.Qu_Sales_Order)(Me._salesorderno)
        Else
            Me._Salesorder = ddx.Load(Of Global.melredor.Quote.Qu_Sales_Order)(Me._salesorderno)
        End If
    End Sub

    ''' <summary>
    ''' Links the object directly. Passing Nothing clears salesorderno and always reports a change.
    ''' An object whose key equals the stored key reports nothing. Any other object sets the key
    ''' from its __primarykey and reports salesorderno.
    ''' </summary>
    Public Sub setSalesorder(ob As Global.melredor.Quote.Qu_Sales_Order)
        Dim changed As Boolean
        If Me.isloadedSalesorder Then
            If Me.Salesorder IsNot ob Then
                changed = True
            Else
                changed = False
            End If
        Else
            changed = True
        End If

        Me._Salesorder = ob
        If ob Is Nothing Then
            Me._salesorderno = DirectCast(Nothing, Nullable(Of Integer))
        ElseIf Not (Me._salesorderno Is Nothing) AndAlso Me._salesorderno = ob.__primarykey Then
            changed = False
        Else
            Me._salesorderno = Convert.ToInt32(ob.__primarykey)
            changed = True
        End If
        If changed Then Me.PropertyHasChanged("salesorderno")
    End Sub


    ''' <summary>
    ''' Holds the name and type map used by DDbase.SanitizeDictionary. It includes the navigation
    ''' names Prodrun and Salesorder alongside the three columns.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim rt As New Dictionary(Of String, System.Type)(3)
        rt("prodrunsalesorderno") = GetType(Integer)
        rt("prodrunno") = GetType(Nullable(Of Integer))
        rt("Prodrun") = GetType(Nullable(Of Integer))
        rt("salesorderno") = GetType(Nullable(Of Integer))
        rt("Salesorder") = GetType(Nullable(Of Integer))
        Return rt
    End Function

    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Sets fields directly, skipping the zero-to-Nothing rule, the existence checks and
    ''' notification, and leaves loaded objects untouched. DBNull becomes Nothing, and for the
    ''' non-nullable primary key that is 0. Keys missing from dict leave their fields as they were.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim tmp As Object = Nothing
        If dict.TryGetValue("prodrunsalesorderno", tmp) Then
            If tmp Is DBNull.Value Then
                Me._prodrunsalesorderno = Nothing
            Else
                Me._prodrunsalesorderno = tmp
            End If
        End If
        If dict.TryGetValue("prodrunno", tmp) Then
            If tmp Is DBNull.Value Then
                Me._prodrunno = Nothing
            Else
                Me._prodrunno = tmp
            End If
        End If
        If dict.TryGetValue("salesorderno", tmp) Then
            If tmp Is DBNull.Value Then
                Me._salesorderno = Nothing
            Else
                Me._salesorderno = tmp
            End If
        End If
    End Sub
''' <summary>
''' Exports the three raw column values by name. Null links stay Nothing.
''' </summary>
Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(3)
        dict("prodrunsalesorderno") = Me._prodrunsalesorderno
        dict("prodrunno") = Me._prodrunno
        dict("salesorderno") = Me._salesorderno
        Return dict
    End Function


''' <summary>
''' Reads each column only when colidx has an ordinal for it, using GetInt32 for all three. A
''' database null becomes Nothing, which is 0 for the primary key.
''' </summary>
Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("prodrunsalesorderno", i) Then
            If reader.IsDBNull(i) Then
                Me._prodrunsalesorderno = Nothing
            Else
                Me._prodrunsalesorderno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("prodrunno", i) Then
            If reader.IsDBNull(i) Then
                Me._prodrunno = Nothing
            Else
                Me._prodrunno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("salesorderno", i) Then
            If reader.IsDBNull(i) Then
                Me._salesorderno = Nothing
            Else
                Me._salesorderno = reader.GetInt32(i)
            End If
        End If
    End Sub


    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "ST_BOM_PROD_RUN_SALESORDER"
        End Get
    End Property


    ''' <summary>
    ''' The setter converts with CInt and goes through the prodrunsalesorderno property, so
    ''' PropertyModify and notification both apply.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Me.prodrunsalesorderno
        End Get
        Set(value As Object)
            Me.prodrunsalesorderno = CInt(value)
        End Set
    End Property


    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "prodrunsalesorderno"
        End Get
    End Property

    Public ReadOnly Property prodrunsalesorderno_NiceID() As String
        Get
            Return Me.prodrunsalesorderno.ToString
        End Get
    End Property

End Class
End Namespace
End Namespace
