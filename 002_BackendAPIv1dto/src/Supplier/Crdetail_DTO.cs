/*
 * Holds one transaction row with detailno, decimal debit and credit, references such as reference,
 * suppinvno and orderno, and recon and payment values including cr_reconno, recon_complete, three
 * payment_ decimals and payment_journalno.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Crdetail_DTO : DTOBase
{
    public long detailno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public string allocationnote { get; set; } 
    public long? auditno { get; set; } 
    public string bdreftype { get; set; } 
    public long? branchno { get; set; } 
    public long? clerkno { get; set; } 
    public decimal credit { get; set; } 
    public long? creditorno { get; set; } 
    /// <summary>
    /// crrekonno and cr_reconno are separate nullable properties; setting one leaves the other
    /// unchanged.
    /// </summary>
    public long? crrekonno { get; set; } 
    public decimal debit { get; set; } 
    public string description { get; set; } 
    public long? docrefno { get; set; } 
    public DateTime? editdate { get; set; } 
    public long? empno { get; set; } 
    /// <summary>
    /// The name ends in an underscore and must be referenced exactly so.
    /// </summary>
    public string module_ { get; set; } 
    public string nota { get; set; } 
    public string orderno { get; set; } 
    public DateTime? purdate { get; set; } 
    public string reference { get; set; } 
    public int serverno { get; set; } 
    public string suppinvno { get; set; } 
    public long? usereditno { get; set; } 
    public decimal allocation { get; set; } 
    public long? cr_recon_detailno { get; set; } 
    public long? cr_reconno { get; set; } 
    public bool recon_complete { get; set; } 
    /// <summary>
    /// The three payment_ decimals are independent values; nothing here sums them against debit,
    /// credit or allocation.
    /// </summary>
    public decimal payment_credits { get; set; } 
    public decimal payment_discount { get; set; } 
    public decimal payment_amount { get; set; } 
    public long? payment_journalno { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
