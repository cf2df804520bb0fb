' Represents one row of the INV_INVOICE_STOCKCOLLECT_DETAIL table, linking a stock collection and
' an invoice detail line with a collected quantity. Each property setter passes its value through
' PropertyModify, compares it with the stored field and calls PropertyHasChanged only when it
' differs. The two foreign-key setters can also check through the attached context that the
' referenced row exists. The related objects are cached lazily: their getters load them on demand
' when __AutoLoad is set, and changing a key drops the cached object. The dictionary and
' data-reader loaders write the backing fields directly, so they skip those hooks, checks and
' notifications.
Imports melredor.Utils.Serialization
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports Newtonsoft.Json


Imports System
Imports System.Data
Imports System.Collections
Imports System.Collections.Generic

Imports melredor.Product


Namespace DD.Invoice

''' <summary>
''' Only the DataMember properties are serialized by data contract; the navigation properties are
''' excluded from both DataContract and Json output, so a round trip carries keys but not loaded
''' related objects.
''' </summary>
<Serializable()> _
<DataContract()> _
Public Class Inv_Invoice_Stockcollect_Detail
   Inherits DDbase

   Public Sub New()

   End Sub


#Region "Fields"
Private _collectiondetailno As Integer
Private _collectionno As Nullable(Of Integer)
''' <summary>
''' Cache for the related stock collection; it is valid only while its primary key matches
''' _collectionno, and the key setter clears it.
''' </summary>
Private _Collection As Global.melredor.Invoice.Inv_Invoice_Stockcollect =  Nothing
Private _inv_invoice_detailno As Nullable(Of Integer)
Private _Inv_Invoice_Detail As Global.melredor.Invoice.Inv_Invoice_Detail =  Nothing
''' <summary>
''' Stored with precision 18 and scale 6; the setter and the reader clamp to that range.
''' </summary>
Private _quantity_collected As Decimal
#End Region

#Region "Readonly Properties"
   <IgnoreDataMember()> _
   Public Overrides ReadOnly Property __table() As String
      Get
         Return "INV_INVOICE_STOCKCOLLECT_DETAIL"
      End Get
   End Property

   ''' <summary>
   ''' Exposes collectiondetailno as an untyped key; the setter converts with CInt, so a value such
   ''' as the string "7" becomes 7, Nothing becomes 0, and a non-numeric value throws.
   ''' </summary>
   <IgnoreDataMember()> _
   Public Overrides Property __primarykey() As Object
      Get
         Return Me.collectiondetailno
      End Get
      Set(value As Object)
          Me.collectiondetailno = CInt(value)
      End Set
   End Property
   <IgnoreDataMember()> _
   Public Overrides ReadOnly Property __pkcolname() As String
      Get
         Return "collectiondetailno"
      End Get
   End Property



   ''' <summary>
   ''' Plain string form of the key, e.g. 42 gives "42"; it never returns Nothing because the key is
   ''' not nullable.
   ''' </summary>
   Public ReadOnly Property collectiondetailno_NiceID() As String
      Get
         Return Me.collectiondetailno.ToString
      End Get
   End Property

#End Region


#Region "Properties"
   <DataMember()> _
   Public Overridable Property collectiondetailno() As Integer
      Get
         Return Me._collectiondetailno
      End Get
      Set(ByVal value As Integer)
         Dim _changed As Boolean = False
         ' PropertyModify may replace the incoming value, so the comparison below uses its result
         ' and not the caller's value.
         Dim x = Me.PropertyModify("collectiondetailno", value)
         value = CType(x, Integer)
         If Me._collectiondetailno <> value Then
            _changed = True
         End If
         If _changed Then
            Me._collectiondetailno = value
            Me.PropertyHasChanged("collectiondetailno")
         End If
      End Set
   End Property

   <DataMember()> _
   Public Overridable Property collectionno() As Nullable(Of Integer)
      Get
         Return Me._collectionno
      End Get
      Set(ByVal value As Nullable(Of Integer))
         ' Zero means no reference, so 0 and Nothing are equivalent; setting 0 when the key is
         ' already Nothing produces no change notification.
         If (Not value Is Nothing) AndAlso (value = 0) Then
            value = Nothing
         End If

         Dim _changed As Boolean = False
         Dim x = Me.PropertyModify("collectionno", value)
         value = x
         value = x
         ' Nullable.Equals handles the Nothing cases, so clearing an already empty key counts as
         ' no change.
         If Nullable.Equals(value, Nothing) Then
            If Not Nullable.Equals(Me._collectionno, Nothing) Then
               _changed = True
            End If
         Else
            If Not value.Equals(Me._collectionno) Then
               _changed = True
            End If
         End If
         If _changed Then
             ' The existence query runs only when a context is attached, the new key is not
             ' Nothing, the context is not loading and __checkForeignExists is set; on failure it
             ' throws before any field is touched, so the old key stays.
             If (Not Me._ddx Is Nothing) AndAlso (Not value Is Nothing) AndAlso (Me._ddx._loading = False And Me.__checkForeignExists) AndAlso Me._ddx.Exists(Of Global.melredor.Invoice.Inv_Invoice_Stockcollect)(value) = False Then
                Throw New DatabaseNotFoundException(String.Format("INV_INVOICE_STOCKCOLLECT #{0} Does Not Exist In Database [Inv_Invoice_Stockcollect_Detail]", value))
             End If
             ' Dropping the cached object forces the next Collection access or loadCollection call
             ' to fetch the row for the new key.
             Me._Collection = Nothing
             Me._collectionno = value
            Me.PropertyHasChanged("collectionno")
         End If
      End Set
   End Property

   <System.ComponentModel.Browsable(True)> _
       <JsonIgnore()> <IgnoreDataMember()>
   Public Overridable ReadOnly Property Collection() As Global.melredor.Invoice.Inv_Invoice_Stockcollect
      Get
         If Me._collectionno Is Nothing Then
            Return Nothing
         End If
         ' With no cached object, the getter either loads it automatically or throws, so callers
         ' without __AutoLoad must call loadCollection first.
         If Me._Collection Is Nothing Then
            If Me.__AutoLoad Then
                     ' If no context is attached, loadCollection returns silently under
                     ' __AutoLoad, and this getter then returns Nothing even though a key is set.
                     Me.loadCollection()
            Else
               Throw New Exception("Attempted to access Collection before calling loadCollection [INV_INVOICE_STOCKCOLLECT]")
            End If
         End If
         Return Me._Collection
      End Get
   End Property

   Public ReadOnly Property collectionno_NiceID() As String
      Get
         If Me.collectionno Is Nothing Then
            Return Nothing
         Else
            Return Me.collectionno.ToString
         End If
      End Get
   End Property

   Public Function isloadedCollection() As Boolean
      If Me._Collection Is Nothing Then
         Return False
      End If
      Return True
   End Function

   Public Sub unloadCollection()
      Me._Collection = Nothing
   End Sub

   ''' <summary>
   ''' Loads the related stock collection for the current key through the context; cached selects
   ''' LoadCached instead of Load, and reload forces a fetch even when an object is already held.
   ''' </summary>
   Public Sub loadCollection(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
      Dim ctx As MelreDorContext = Me._ddx
      If ctx Is Nothing Then
         If Me.__AutoLoad Then
            Return
         End If
         Throw New Exception("_ddx DataContext not set - loadCollection")
      End If
      If Me._collectionno Is Nothing Then
         Me._Collection = Nothing
      Else
         ' A cached object whose key no longer matches is refetched; for example, if the cached
         ' object has key 5 and _collectionno is 6, the row with key 6 is loaded.
         If Me._Collection Is Nothing OrElse reload OrElse (Me._Collection IsNot Nothing AndAlso Me._Collection.__primarykey <> Me._collectionno) Then
            If cached Then
               Me._Collection = ctx.LoadCached(Of Global.melredor.Invoice.Inv_Invoice_Stockcollect)(Me._collectionno)
            Else
               Me._Collection = ctx.Load(Of Global.melredor.Invoice.Inv_Invoice_Stockcollect)(Me._collectionno)
            End If
         End If
      End If
   End Sub

   ''' <summary>
   ''' Sets the related object and its key together, bypassing PropertyModify and the existence
   ''' check; a notification is raised for collectionno only when the key or the held object
   ''' actually changes.
   ''' </summary>
   Public Sub setCollection(ByVal ob As Global.melredor.Invoice.Inv_Invoice_Stockcollect)
      Dim _changed As Boolean
      If Me.isloadedCollection() Then
         If Me.Collection IsNot ob Then
            _changed = True
         Else
            _changed = False
         End If
      Else
         _changed = True
      End If
      Me._Collection = ob
      If ob Is Nothing Then
         Me._collectionno = Nothing
      ElseIf (Not Me._collectionno Is Nothing) AndAlso Me._collectionno = ob.__primarykey Then
         _changed = False
      Else
         ' An object whose key is Nothing or non-numeric cannot be converted here: Nothing becomes
         ' 0, and a non-numeric value throws.
         Me._collectionno = Convert.ToInt32(ob.__primarykey)
         _changed = True
      End If
      If _changed Then
         Me.PropertyHasChanged("collectionno")
      End If
   End Sub


   <DataMember()> _
   Public Overridable Property inv_invoice_detailno() As Nullable(Of Integer)
      Get
         Return Me._inv_invoice_detailno
      End Get
      Set(ByVal value As Nullable(Of Integer))
         If (Not value Is Nothing) AndAlso (value = 0) Then
            value = Nothing
         End If

         Dim _changed As Boolean = False
         Dim x = Me.PropertyModify("inv_invoice_detailno", value)
         value = x
         value = x
         If Nullable.Equals(value, Nothing) Then
            If Not Nullable.Equals(Me._inv_invoice_detailno, Nothing) Then
               _changed = True
            End If
         Else
            If Not value.Equals(Me._inv_invoice_detailno) Then
               _changed = True
            End If
         End If
         If _changed Then
             ' This follows the same rules as the collectionno check, but it queries
             ' Inv_Invoice_Detail rows.
             If (Not Me._ddx Is Nothing) AndAlso (Not value Is Nothing) AndAlso (Me._ddx._loading = False And Me.__checkForeignExists) AndAlso Me._ddx.Exists(Of Global.melredor.Invoice.Inv_Invoice_Detail)(value) = False Then
                Throw New DatabaseNotFoundException(String.Format("INV_INVOICE_DETAIL #{0} Does Not Exist In Database [Inv_Invoice_Stockcollect_Detail]", value))
             End If
             Me._Inv_Invoice_Detail = Nothing
             Me._inv_invoice_detailno = value
            Me.PropertyHasChanged("inv_invoice_detailno")
         End If
      End Set
   End Property

   <System.ComponentModel.Browsable(True)> _
       <IgnoreDataMember()> <JsonIgnore()>
   Public Overridable ReadOnly Property Inv_Invoice_Detail() As Global.melredor.Invoice.Inv_Invoice_Detail
      Get
         If Me._inv_invoice_detailno Is Nothing Then
            Return Nothing
         End If
         If Me._Inv_Invoice_Detail Is Nothing Then
            If Me.__AutoLoad Then
                     Me.loadInv_Invoice_Detail()
            Else
               Throw New Exception("Attempted to access Inv_Invoice_Detail before calling loadInv_Invoice_Detail [INV_INVOICE_DETAIL]")
            End If
         End If
         Return Me._Inv_Invoice_Detail
      End Get
   End Property

   Public ReadOnly Property inv_invoice_detailno_NiceID() As String
      Get
         If Me.inv_invoice_detailno Is Nothing Then
            Return Nothing
         Else
            Return Me.inv_invoice_detailno.ToString
         End If
      End Get
   End Property

   Public Function isloadedInv_Invoice_Detail() As Boolean
      If Me._Inv_Invoice_Detail Is Nothing Then
         Return False
      End If
      Return True
   End Function

   Public Sub unloadInv_Invoice_Detail()
      Me._Inv_Invoice_Detail = Nothing
   End Sub

   Public Sub loadInv_Invoice_Detail(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
      Dim ctx As MelreDorContext = Me._ddx
      If ctx Is Nothing Then
         If Me.__AutoLoad Then
            Return
         End If
         Throw New Exception("_ddx DataContext not set - loadInv_Invoice_Detail")
      End If
      If Me._inv_invoice_detailno Is Nothing Then
         Me._Inv_Invoice_Detail = Nothing
      Else
         ' A cached detail whose key differs from _inv_invoice_detailno is refetched, just as in
         ' loadCollection.
         If Me._Inv_Invoice_Detail Is Nothing OrElse reload OrElse (Me._Inv_Invoice_Detail IsNot Nothing AndAlso Me._Inv_Invoice_Detail.__primarykey <> Me._inv_invoice_detailno) Then
            If cached Then
               Me._Inv_Invoice_Detail = ctx.LoadCached(Of Global.melredor.Invoice.Inv_Invoice_Detail)(Me._inv_invoice_detailno)
            Else
               Me._Inv_Invoice_Detail = ctx.Load(Of Global.melredor.Invoice.Inv_Invoice_Detail)(Me._inv_invoice_detailno)
            End If
         End If
      End If
   End Sub

   ''' <summary>
   ''' Mirrors setCollection for the invoice detail: passing Nothing clears the key, and passing an
   ''' object with the same key as before raises no notification.
   ''' </summary>
   Public Sub setInv_Invoice_Detail(ByVal ob As Global.melredor.Invoice.Inv_Invoice_Detail)
      Dim _changed As Boolean
      If Me.isloadedInv_Invoice_Detail() Then
         If Me.Inv_Invoice_Detail IsNot ob Then
            _changed = True
         Else
            _changed = False
         End If
      Else
         _changed = True
      End If
      Me._Inv_Invoice_Detail = ob
      If ob Is Nothing Then
         Me._inv_invoice_detailno = Nothing
      ElseIf (Not Me._inv_invoice_detailno Is Nothing) AndAlso Me._inv_invoice_detailno = ob.__primarykey Then
         _changed = False
      Else
         Me._inv_invoice_detailno = Convert.ToInt32(ob.__primarykey)
         _changed = True
      End If
      If _changed Then
         Me.PropertyHasChanged("inv_invoice_detailno")
      End If
   End Sub


   <DataMember()> _
   Public Overridable Property quantity_collected() As Decimal
      Get
         Return Me._quantity_collected
      End Get
      Set(ByVal value As Decimal)
         Dim _changed As Boolean = False
         ' Out-of-range values are clamped only when no context is attached or the context is not
         ' loading; during a load, the value passes through unchanged.
         If value > MaxValuePrecisionScale(18, 6) Then
             If (Me._ddx Is Nothing) OrElse (Me._ddx._loading = False) Then
                value = MaxValuePrecisionScale(18, 6)
             End If
         End If
         If value < MinValuePrecisionScale(18, 6) Then
             If (Me._ddx Is Nothing) OrElse (Me._ddx._loading = False) Then
                value = MinValuePrecisionScale(18, 6)
             End If
         End If
         ' The clamped value still goes through PropertyModify, which may return a value outside
         ' the range.
         Dim x = Me.PropertyModify("quantity_collected", value)
         value = CType(x, Decimal)
         If Me._quantity_collected <> value Then
            _changed = True
         End If
         If _changed Then
            Me._quantity_collected = value
            Me.PropertyHasChanged("quantity_collected")
         End If
      End Set
   End Property
#End Region


   ''' <summary>
   ''' Maps each accepted dictionary key to its expected type for SanitizeDictionary; the navigation
   ''' names are typed as nullable integers, like their keys.
   ''' </summary>
   Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim _dict As New Dictionary(Of String, Type)(4)
      _dict.Add("collectiondetailno", GetType(Integer))
      _dict.Add("collectionno", GetType(Nullable(Of Integer)))
      _dict.Add("Collection", GetType(Nullable(Of Integer)))
      _dict.Add("inv_invoice_detailno", GetType(Nullable(Of Integer)))
      _dict.Add("Inv_Invoice_Detail", GetType(Nullable(Of Integer)))
      _dict.Add("quantity_collected", GetType(Decimal))
      Return _dict
   End Function

   Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
      Return DDbase.SanitizeDictionary(_Fields, dict)
   End Function

   ''' <summary>
   ''' Writes the backing fields directly, so there is no 0-to-Nothing mapping, clamping, existence
   ''' check or change notification; keys absent from dict leave their fields unchanged.
   ''' </summary>
   Public Overrides Sub _FromDictionary(dict As Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
       If sanitize Then
           dict = _SanitizeDictionary(dict)
       End If
       Dim _value As Object = Nothing
       If dict.TryGetValue("collectiondetailno", _value) Then
          If _value Is DBNull.Value Then
             ' A DBNull key becomes 0, because Nothing assigned to an Integer field yields its
             ' default.
             Me._collectiondetailno = Nothing
          Else
             Me._collectiondetailno = CType(_value, Integer)
          End If
       End If
      If dict.TryGetValue("collectionno", _value) Then
         If _value Is DBNull.Value Then
            Me._collectionno = Nothing
         Else
            Me._collectionno = CType(_value, Nullable(Of Integer))
         End If
      End If
      If dict.TryGetValue("inv_invoice_detailno", _value) Then
         If _value Is DBNull.Value Then
            Me._inv_invoice_detailno = Nothing
         Else
            Me._inv_invoice_detailno = CType(_value, Nullable(Of Integer))
         End If
      End If
       If dict.TryGetValue("quantity_collected", _value) Then
          If _value Is DBNull.Value Then
             ' A DBNull quantity becomes 0, for the same reason.
             Me._quantity_collected = Nothing
          Else
             Me._quantity_collected = CType(_value, Decimal)
          End If
       End If
   End Sub

    ''' <summary>
    ''' Emits only the four column fields under their column names; empty foreign keys are stored as
    ''' Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(4)
        dict("collectiondetailno") = Me._collectiondetailno
        dict("collectionno") = Me._collectionno
        dict("inv_invoice_detailno") = Me._inv_invoice_detailno
        dict("quantity_collected") = Me._quantity_collected
        Return dict
    End Function

   ''' <summary>
   ''' colidx maps column names to reader ordinals, so columns missing from the result set are
   ''' skipped and their fields keep their current values.
   ''' </summary>
   Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Generic.Dictionary(Of String, Integer))
      Dim i As Integer = Nothing
       If colidx.TryGetValue("collectiondetailno", i) Then
          If reader.IsDBNull(i) Then
             Me._collectiondetailno = Nothing
          Else
             Me._collectiondetailno = reader.GetInt32(i)
          End If
       End If
      If colidx.TryGetValue("collectionno", i) Then
         If reader.IsDBNull(i) Then
            Me._collectionno = Nothing
         Else
            ' GetInt32 requires the column to be an integer type; other types throw instead of
            ' being converted.
            Me._collectionno = reader.GetInt32(i)
         End If
      End If
      If colidx.TryGetValue("inv_invoice_detailno", i) Then
         If reader.IsDBNull(i) Then
            Me._inv_invoice_detailno = Nothing
         Else
            Me._inv_invoice_detailno = reader.GetInt32(i)
         End If
      End If
       If colidx.TryGetValue("quantity_collected", i) Then
          If reader.IsDBNull(i) Then
             Me._quantity_collected = Nothing
          Else
             ' Only the upper bound is applied on read; a value below the minimum is stored as
             ' read.
             Me._quantity_collected = Math.Min(reader.GetDecimal(i), MaxValuePrecisionScale(18, 6))
          End If
       End If
   End Sub

End Class

End Namespace
