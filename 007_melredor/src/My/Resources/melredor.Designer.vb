Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class melredor
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("melredor.melredor", GetType(melredor).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Can&apos;t return service item.
        '''</summary>
        Friend Shared ReadOnly Property can_not_return_service_item() As String
            Get
                Return ResourceManager.GetString("can_not_return_service_item", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Can&apos;t return trade in item.
        '''</summary>
        Friend Shared ReadOnly Property can_not_return_trade_in_item() As String
            Get
                Return ResourceManager.GetString("can_not_return_trade_in_item", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Trying to return item on sales invoice more than stock allocated.
        '''</summary>
        Friend Shared ReadOnly Property more_than_stock_allocated() As String
            Get
                Return ResourceManager.GetString("more_than_stock_allocated", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Not enough stock is available (in warehouse).
        '''</summary>
        Friend Shared ReadOnly Property not_enough_stock_available() As String
            Get
                Return ResourceManager.GetString("not_enough_stock_available", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Quantity is equals or below zero.
        '''</summary>
        Friend Shared ReadOnly Property quantity_equals_or_below_zero0() As String
            Get
                Return ResourceManager.GetString("quantity_equals_or_below_zero0", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Tax is not part of selected tax system.
        '''</summary>
        Friend Shared ReadOnly Property tax_not_part_of_selected_tax_system() As String
            Get
                Return ResourceManager.GetString("tax_not_part_of_selected_tax_system", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Warehouse is required.
        '''</summary>
        Friend Shared ReadOnly Property warehouse_required() As String
            Get
                Return ResourceManager.GetString("warehouse_required", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Welcome to the MelreDor Framework.
        '''</summary>
        Friend Shared ReadOnly Property welcome() As String
            Get
                Return ResourceManager.GetString("welcome", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
