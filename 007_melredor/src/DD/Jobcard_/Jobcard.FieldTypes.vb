' Describes the field types of a job card record and uses them to process an incoming dictionary
' of values. _Fields builds a fresh map from each field name to the .NET type it holds.
' _SanitizeDictionary passes that map, together with the caller's dictionary, to the shared
' DDbase.SanitizeDictionary and returns whatever that produces. No state is kept between calls, so
' neither method depends on the other having run first.
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports FirebirdSql.Data.FirebirdClient


Namespace DD.Jobcard_
Partial Class Jobcard
    Inherits DDbase

    ''' <summary>
    ''' Callers pass field values keyed by name, and the job card's own type map is supplied so the
    ''' base class method works against this record's field list.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' The map is rebuilt on every call because _Fields holds no cached copy.
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Keys are matched with the default case-sensitive string comparer, so pairs such as
    ''' "useredit" and "Useredit", or "comeback_of" and "Comeback_Of", are separate entries. Most
    ''' linked-record fields appear twice: a lowercase name ending in "no" and a capitalised name
    ''' without it, both typed Integer? so either may be null.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        ' 93 is only the starting capacity; the 118 keys added below make the dictionary grow past
        ' it. Assigning through the indexer replaces an existing key instead of throwing, so a
        ' repeated name would keep only its last type.
        Dim a As New Dictionary(Of String, System.Type)(93)
        ' jobno is a plain Integer, so unlike the linked-record numbers it cannot be null; the
        ' same holds for exported, serverno and timetableno.
        a("jobno") = GetType(Integer)
        a("aktief") = GetType(Boolean)
        a("amount_cash") = GetType(Decimal)
        a("amountfixed") = GetType(Decimal)
        a("branchno") = GetType(Integer?)
        a("Branch") = GetType(Integer?)
        a("change") = GetType(Decimal)
        a("checkbyno") = GetType(Integer?)
        a("Checkby") = GetType(Integer?)
        a("completed") = GetType(Boolean)
        a("contact") = GetType(String)
        a("contact_telno") = GetType(String)
        a("contact_email") = GetType(String)
        a("counterreading") = GetType(Decimal)
        a("custno") = GetType(Integer?)
        a("Cust") = GetType(Integer?)
        a("customer_address") = GetType(String)
        a("customer_vatno") = GetType(String)
        a("customer_name") = GetType(String)
        a("customerserviceitemno") = GetType(Integer?)
        a("Customerserviceitem") = GetType(Integer?)
        ' Date fields use DateTime? so an unset date can be held as null rather than as a default
        ' date value.
        a("dateclientfetch") = GetType(DateTime?)
        a("datecompleted") = GetType(DateTime?)
        a("datein") = GetType(DateTime?)
        a("datestart") = GetType(DateTime?)
        a("editdate") = GetType(DateTime?)
        a("employeeno") = GetType(Integer?)
        a("Employee") = GetType(Integer?)
        a("exported") = GetType(Integer)
        a("grvno") = GetType(Integer?)
        a("Grv") = GetType(Integer?)
        a("internaljob") = GetType(Boolean)
        a("invoiceno") = GetType(Integer?)
        a("Invoice") = GetType(Integer?)
        a("istemplate") = GetType(Boolean)
        a("jobcardtype") = GetType(String)
        a("memo") = GetType(String)
        a("namefetch") = GetType(String)
        a("note1") = GetType(String)
        a("note2") = GetType(String)
        a("orderclient") = GetType(String)
        a("projectno") = GetType(Integer?)
        a("Project") = GetType(Integer?)
        a("quoteno") = GetType(Integer?)
        a("Quote") = GetType(Integer?)
        a("serverno") = GetType(Integer)
        a("serviceenquiry") = GetType(Boolean)
        a("statusno") = GetType(Integer?)
        a("Status") = GetType(Integer?)
        a("technicianno") = GetType(Integer?)
        a("Technician") = GetType(Integer?)
        a("timepromised") = GetType(DateTime?)
        a("timetableno") = GetType(Integer)
        a("total_exc") = GetType(Decimal)
        a("total_inc") = GetType(Decimal)
        a("total_tax") = GetType(Decimal)
        a("typeno") = GetType(Integer?)
        a("Type") = GetType(Integer?)
        a("useredit") = GetType(Integer?)
        a("Useredit") = GetType(Integer?)
        a("amount_cheque") = GetType(Decimal)
        a("amount_creditcard") = GetType(Decimal)
        a("amount_debitcard") = GetType(Decimal)
        a("amount_directbank") = GetType(Decimal)
        a("amount_onaccount") = GetType(Decimal)
        a("amount_tendered") = GetType(Decimal)
        a("amount_voucher") = GetType(Decimal)
        a("amount_3rdparty_finance") = GetType(Decimal)
        a("amount_other") = GetType(Decimal)
        a("voucher_no") = GetType(String)
        a("chequeno") = GetType(String)
        a("discount_amount") = GetType(Decimal)
        a("discount_percent") = GetType(Decimal)
        a("due") = GetType(Decimal)
        a("rounding") = GetType(Decimal)
        a("cancelled") = GetType(Boolean)
        a("binno") = GetType(Integer?)
        a("Bin") = GetType(Integer?)
        a("is_ready_for_collection") = GetType(Boolean)
        a("comeback_of") = GetType(Integer?)
        a("Comeback_Of") = GetType(Integer?)
        a("directbank_bankglaccno") = GetType(Integer?)
        a("Directbank_Bankglacc") = GetType(Integer?)
        a("estimated_hours_labour") = GetType(Decimal)
        a("taxsystemno") = GetType(Integer?)
        a("Taxsystem") = GetType(Integer?)
        a("use_freehand_detail") = GetType(Boolean)
        a("freehand_detail_description") = GetType(String)
        a("sending_warehouseno") = GetType(Integer?)
        a("Sending_Warehouse") = GetType(Integer?)
        a("custom_str_1") = GetType(String)
        a("custom_str_2") = GetType(String)
        a("custom_str_3") = GetType(String)
        a("custom_str_4") = GetType(String)
        a("custom_bool_1") = GetType(Boolean)
        a("custom_bool_2") = GetType(Boolean)
        a("auditno") = GetType(Integer?)
        a("Audit") = GetType(Integer?)
        a("internal_glaccno") = GetType(Integer?)
        a("Internal_Glacc") = GetType(Integer?)
        a("customer_delivery_address") = GetType(String)
        a("is_deposit_paid") = GetType(Boolean)
        a("inv_3rdparty_financeno") = GetType(Integer?)
        a("Inv_3Rdparty_Finance") = GetType(Integer?)
        ' The signature image is typed as a raw byte array, with signature_data kept alongside it
        ' as a String.
        a("signature_image") = GetType(Byte())
        a("signature_data") = GetType(String)
        a("can_be_fulfilled") = GetType(Boolean)
        a("paidbyno") = GetType(Integer?)
        a("Paidby") = GetType(Integer?)
        a("due_date") = GetType(DateTime?)
        a("allow_belowminstgroupmarkup") = GetType(Boolean)
        a("customer_billing_addressno") = GetType(Integer?)
        a("Customer_Billing_Address") = GetType(Integer?)
        a("customer_delivery_addressno") = GetType(Integer?)
        ' Despite the similar name, this Integer? key is distinct from the String field
        ' customer_delivery_address; it pairs with customer_delivery_addressno the same way Cust
        ' pairs with custno.
        a("Customer_Delivery_Address_Object") = GetType(Integer?)
        a("rep2no") = GetType(Integer?)
        a("Rep2") = GetType(Integer?)
        ' Money amounts such as deposit_amount_paid use non-nullable Decimal, unlike the Integer?
        ' link fields.
        a("deposit_amount_paid") = GetType(Decimal)
        ' Each call returns a new dictionary, so a caller that modifies it does not affect later
        ' calls.
        Return a
    End Function

End Class
End Namespace
