/*
 * Holds one journal detail line with decimal debit, credit and vatamount, and nullable crjrnlno,
 * glaccno, supplierno and vattypeno references.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Cr_Journal_Detail_DTO : DTOBase
{
    public long crjrnldetailno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    /// <summary>
    /// credit, debit and vatamount are stored independently; nothing here derives one from another
    /// or checks that only one is set.
    /// </summary>
    public decimal credit { get; set; } 
    public long? crjrnlno { get; set; } 
    public decimal debit { get; set; } 
    public string description { get; set; } 
    public long? glaccno { get; set; } 
    public string note { get; set; } 
    public string reference { get; set; } 
    public long? supplierno { get; set; } 
    public DateTime? transdate { get; set; } 
    public decimal vatamount { get; set; } 
    public long? vattypeno { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
