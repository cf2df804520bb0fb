using System;

namespace Backend.API.v1.dto.GL;

/// <summary>
/// Holds one dated loan entry with separate Decimal interest_amount, payment_amount,
/// principal_amount and fee_amount, tied back by the nullable loanno.
/// </summary>
public class Gl_Loan_Detail_DTO : DTOBase
{
    public Int64 loandetailno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? loanno { get; set; }
    public Int64? auditno { get; set; }
    public DateTime? datum { get; set; }
    public String description { get; set; }
    public Int64? edit_userno { get; set; }
    public DateTime? edit_datetime { get; set; }
    /// <summary>
    /// The four amounts are stored independently; nothing here checks, for example, that a payment
    /// of 1000 equals interest 200 plus principal 800.
    /// </summary>
    public Decimal interest_amount { get; set; }
    public Decimal payment_amount { get; set; }
    public Decimal principal_amount { get; set; }
    public Decimal fee_amount { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
