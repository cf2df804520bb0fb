using System;

namespace Backend.API.v1.dto.GL;

/// <summary>
/// Holds one EFT batch line: a Decimal amount for a custno, with eftbatchno of the same Int64 type
/// as the batch class's key.
/// </summary>
public class Gl_Eft_Batch_Detail_DTO : DTOBase
{
    public Int64 eftbatchdetailno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? eftbatchno { get; set; }
    public Int64? custno { get; set; }
    /// <summary>
    /// Decimal keeps an amount such as 1234.56 exact, and an unset amount reads as 0.
    /// </summary>
    public Decimal amount { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
