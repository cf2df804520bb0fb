' Holds one product record exchanged through the DataContractSerializer and notifies listeners
' when a property value is replaced. Each public property wraps a private backing field. Its
' setter compares the incoming value with the stored one, and only when they differ stores it and
' calls RaisePropertyChanged with the property's name. Elements the serializer does not recognise
' are kept in ExtensionData, so they are written back out when a received object is serialized
' again.
Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization

Namespace RectronWS
    
    ''' <summary>
    ''' The empty namespace means the Product element's children are read and written in no XML
    ''' namespace. Serializable additionally allows field-based serialization of the private fields.
    ''' </summary>
    <System.Serializable(),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Product", [Namespace]:=""),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    Public Class Product
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps the extension data out of field-based serialization; only the
        ''' DataContractSerializer fills and uses it.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets field-based deserialization accept data that lacks this field,
        ''' leaving it at its default: Nothing, 0 or 0D for the other fields marked the same way.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescriptionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AvailabilityField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PriceField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SupplierItemCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ProductLineField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StatusField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UPCBarcodeField As String
        
        ''' <summary>
        ''' Plain get and set with no change notification; the serializer fills this with unmatched
        ''' elements on read and emits them again on write.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Code and Description have no Order, so they are written first, alphabetically. The rest
        ''' follow by Order 2 to 7: Code, Description, Availability, Price, SupplierItemCode,
        ''' ProductLine, Status, UPCBarcode.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Code() As String
            Get
                Return Me.CodeField
            End Get
            Set
                ' ReferenceEquals compares instances, not text. An equal string held in a
                ' different instance is still stored and raises the event, while assigning Nothing
                ' over Nothing raises nothing.
                If (Object.ReferenceEquals(Me.CodeField, value) <> true) Then
                    Me.CodeField = value
                    Me.RaisePropertyChanged("Code")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DescriptionField, value) <> true) Then
                    Me.DescriptionField = value
                    Me.RaisePropertyChanged("Description")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public Property Availability() As Integer
            Get
                Return Me.AvailabilityField
            End Get
            Set
                ' Equals compares values here, so assigning the same number again leaves the field
                ' untouched and raises no event.
                If (Me.AvailabilityField.Equals(value) <> true) Then
                    Me.AvailabilityField = value
                    Me.RaisePropertyChanged("Availability")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public Property Price() As Decimal
            Get
                Return Me.PriceField
            End Get
            Set
                ' Decimal equality ignores scale. With Price 1.0, assigning 1.00 counts as equal,
                ' so the stored value keeps scale 1 and no event is raised.
                If (Me.PriceField.Equals(value) <> true) Then
                    Me.PriceField = value
                    Me.RaisePropertyChanged("Price")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public Property SupplierItemCode() As String
            Get
                Return Me.SupplierItemCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SupplierItemCodeField, value) <> true) Then
                    Me.SupplierItemCodeField = value
                    Me.RaisePropertyChanged("SupplierItemCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public Property ProductLine() As String
            Get
                Return Me.ProductLineField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ProductLineField, value) <> true) Then
                    Me.ProductLineField = value
                    Me.RaisePropertyChanged("ProductLine")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public Property Status() As String
            Get
                Return Me.StatusField
            End Get
            Set
                If (Object.ReferenceEquals(Me.StatusField, value) <> true) Then
                    Me.StatusField = value
                    Me.RaisePropertyChanged("Status")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public Property UPCBarcode() As String
            Get
                Return Me.UPCBarcodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.UPCBarcodeField, value) <> true) Then
                    Me.UPCBarcodeField = value
                    Me.RaisePropertyChanged("UPCBarcode")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners receive the property name as a string, so each name passed to
        ''' RaisePropertyChanged must match its property exactly for bindings to update.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so setters call this
        ''' unconditionally. Because it is Protected, derived classes can raise it for their own
        ''' properties.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
