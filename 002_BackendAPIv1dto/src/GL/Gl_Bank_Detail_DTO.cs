/*
 * Holds one bank-detail line with separate nullable customerno, supplierno and glaccountno fields
 * and Decimal money fields; the class does not require only one of those three to be set.
 */
using System;

namespace Backend.API.v1.dto.GL;

public class Gl_Bank_Detail_DTO : DTOBase
{
    public Int64 bankdetailno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? banktransno { get; set; }
    public Int64? existing_auditno { get; set; }
    public Int64? existing_gldetailno { get; set; }
    public Int64? customerno { get; set; }
    public Int64? supplierno { get; set; }
    public Int64? glaccountno { get; set; }
    /// <summary>
    /// amount, debit and credit are three independent Decimal fields, and nothing in this class
    /// derives one from the others or keeps them consistent.
    /// </summary>
    public Decimal amount { get; set; }
    public Decimal debit { get; set; }
    public Decimal credit { get; set; }
    public String description { get; set; }
    public String reference { get; set; }
    /// <summary>
    /// match_auditno is nullable, so null stays distinct from 0.
    /// </summary>
    public Int64? match_auditno { get; set; }
    public Int64? branchno { get; set; }
    public Int64? projectno { get; set; }
    public Decimal vatamount { get; set; }
    public Int64? vattypeno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
