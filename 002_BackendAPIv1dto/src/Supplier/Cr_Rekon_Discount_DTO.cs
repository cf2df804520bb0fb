/*
 * Holds one discount row with nullable crdiscountno, cr_reconno, supplierno, supplierjrnlno and
 * glaccountno, plus description, nota and the c_ properties.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Cr_Rekon_Discount_DTO : DTOBase
{
    public long rekondiscountno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public long? crdiscountno { get; set; } 
    public long? cr_reconno { get; set; } 
    public long? supplierno { get; set; } 
    public long? supplierjrnlno { get; set; } 
    public string description { get; set; } 
    public string nota { get; set; } 
    public long? glaccountno { get; set; } 
    /// <summary>
    /// discount_percentage and discount_amount are both stored; no calculation in this class ties
    /// them together.
    /// </summary>
    public decimal discount_percentage { get; set; } 
    public decimal discount_amount { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
