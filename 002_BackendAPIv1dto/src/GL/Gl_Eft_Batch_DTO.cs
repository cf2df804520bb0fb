using System;

namespace Backend.API.v1.dto.GL;

/// <summary>
/// Holds one EFT batch header with two separate status flags, is_completed and is_processed, and
/// optional auditno, customerjournalno and branchno values.
/// </summary>
public class Gl_Eft_Batch_DTO : DTOBase
{
    public Int64 eftbatchno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public String description { get; set; }
    /// <summary>
    /// action_date is nullable, so an instance can exist without one.
    /// </summary>
    public DateTime? action_date { get; set; }
    public String reference_customer { get; set; }
    /// <summary>
    /// bank_glaccountno is a nullable Int64, the same type as the glaccountno fields elsewhere in
    /// this namespace.
    /// </summary>
    public Int64? bank_glaccountno { get; set; }
    public Boolean is_completed { get; set; }
    public Boolean is_processed { get; set; }
    public Int64? auditno { get; set; }
    public Int64? customerjournalno { get; set; }
    public Int64? branchno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
