using System;

namespace Backend.API.v1.dto.Invoice;

/// <summary>
/// Holds one till transaction: seven Decimal tender amounts, amount_payout and a Decimal total, the
/// related invoiceno, creditnoteno, dbpaymentno, cashupno and auditno, and customer fields.
/// </summary>
public class Inv_Till_Transaction_DTO : DTOBase
{
    public Int64 tilltransno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    /// <summary>
    /// The seven amount_ fields and amount_payout are separate from total, and nothing here sums
    /// them; setting cash to 50 and creditcard to 30 leaves total at 0 unless total is set to 80 as
    /// well.
    /// </summary>
    public Decimal amount_cash { get; set; }
    public Decimal amount_cheque { get; set; }
    public Decimal amount_creditcard { get; set; }
    public Decimal amount_debitcard { get; set; }
    public Decimal amount_directbank { get; set; }
    public Decimal amount_voucher { get; set; }
    public Decimal amount_other { get; set; }
    public Int64? auditno { get; set; }
    public Int64? cashupno { get; set; }
    /// <summary>
    /// chequeno and bankbranchcode are Strings, so any leading zeros in them are kept.
    /// </summary>
    public String chequeno { get; set; }
    public Int64? creditnoteno { get; set; }
    public Int64? dbpaymentno { get; set; }
    public Int64? invoiceno { get; set; }
    public Int64? tillno { get; set; }
    public Decimal total { get; set; }
    /// <summary>
    /// transaction_date and edit_datetime are separate nullable values, and neither is derived from
    /// the other here.
    /// </summary>
    public DateTime? transaction_date { get; set; }
    public DateTime? edit_datetime { get; set; }
    public Int64? edit_userno { get; set; }
    public Int64? custno { get; set; }
    public String bankbranchcode { get; set; }
    public String customer_name { get; set; }
    public Int64? branchno { get; set; }
    public Int64? projectno { get; set; }
    public Decimal amount_payout { get; set; }
    public String note { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
