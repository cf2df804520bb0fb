using System;

namespace Backend.API.v1.dto.GL;

/// <summary>
/// Holds one loan's terms: begin_date, term_months, interest_rate_pa, fixedpayment and a fee, with
/// several nullable account numbers, and with every money and rate value held as Decimal.
/// </summary>
public class Gl_Loan_DTO : DTOBase
{
    public Int64 loanno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public String description { get; set; }
    public DateTime? begin_date { get; set; }
    public Int32 term_months { get; set; }
    /// <summary>
    /// interest_rate_pa has no fixed scale here, so whether 7.5 or 0.075 stands for seven and a
    /// half percent depends on the code that reads it.
    /// </summary>
    public Decimal interest_rate_pa { get; set; }
    public Int64? loan_accountno { get; set; }
    public Int64? interest_accountno { get; set; }
    public Int64? payment_accountno { get; set; }
    public Decimal fixedpayment { get; set; }
    public Decimal fee_amount { get; set; }
    public Int64? fee_accountno { get; set; }
    public Int64? fee_vatno { get; set; }
    /// <summary>
    /// is_interest_only defaults to false.
    /// </summary>
    public Boolean is_interest_only { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
