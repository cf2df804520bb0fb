using System;

namespace Backend.API.v1.dto.Invoice;

/// <summary>
/// Holds one till: a Decimal float_amount, an inuse flag, optional machineno and employeeno, and a
/// till_description.
/// </summary>
public class Inv_Tillno_DTO : DTOBase
{
    public Int64 tillno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Decimal float_amount { get; set; }
    /// <summary>
    /// inuse defaults to false, and the class itself does not stop two tills from sharing one
    /// machineno or employeeno.
    /// </summary>
    public Boolean inuse { get; set; }
    public Int64? machineno { get; set; }
    public String till_description { get; set; }
    public Int64? employeeno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
