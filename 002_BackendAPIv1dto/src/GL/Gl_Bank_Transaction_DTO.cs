/*
 * Holds one bank transaction with a Decimal amount, transactionid and transactionhash strings, and
 * optional bankno and datum.
 */
using System;

namespace Backend.API.v1.dto.GL;

public class Gl_Bank_Transaction_DTO : DTOBase
{
    public Int64 banktransno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? bankno { get; set; }
    public DateTime? datum { get; set; }
    public String transactionid { get; set; }
    public String transactionhash { get; set; }
    /// <summary>
    /// amount is a single Decimal that can be negative; the class has no separate debit or credit
    /// field.
    /// </summary>
    public Decimal amount { get; set; }
    public String description { get; set; }
    public String memo { get; set; }
    public String nota { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
