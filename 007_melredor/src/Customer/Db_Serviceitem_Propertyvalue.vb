' Holds the value of one property on a service item, stored as text in propvalue. PropertyName and
' the CastedPropertyValue getter both load the property definition first. The getter converts
' through that definition's CastValue, while the setter stores the value as given.
Namespace Customer
Public Class Db_Serviceitem_Propertyvalue : Inherits DD.Customer.Db_Serviceitem_Propertyvalue
    Implements IDetailObject(Of Db_Serviceitems)

    Public Sub New()
    End Sub

    Public Sub setParent(ob As Db_Serviceitems) Implements IDetailObject(Of Db_Serviceitems).setParent
        setServiceitem(ob)
    End Sub

    Public ReadOnly Property PropertyName As String
        Get
            loadProperty_(False, False)
            Return Property_.name
        End Get
    End Property

    Public Property CastedPropertyValue
        Get
            loadProperty_(False, False)
            Return Property_.CastValue(propvalue)
        End Get
        Set(value)
            propvalue = value
        End Set
    End Property

End Class
End Namespace
