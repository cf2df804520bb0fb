/*
 * Holds one recon row for a nullable supplierno with decimal amount_payable and statement_balance,
 * an is_paid flag, and nullable statement, payment and target dates plus the c_ properties.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Cr_Recon_DTO : DTOBase
{
    public long cr_reconno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public long? supplierno { get; set; } 
    public decimal amount_payable { get; set; } 
    public DateTime? statement_date { get; set; } 
    /// <summary>
    /// Separate from statement_date; both are nullable and nothing here links them.
    /// </summary>
    public DateTime? statement_date_print { get; set; } 
    public decimal statement_balance { get; set; } 
    public bool is_paid { get; set; } 
    public long? auditno { get; set; } 
    public DateTime? payment_date { get; set; } 
    public DateTime? date_created { get; set; } 
    public DateTime? target_payment_date { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
