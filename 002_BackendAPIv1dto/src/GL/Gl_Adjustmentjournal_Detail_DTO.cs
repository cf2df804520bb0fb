/*
 * Holds one adjustment-journal detail line, with debit, credit and vatamount as Decimal and every
 * link to another record as a nullable Int64.
 */
using System;

namespace Backend.API.v1.dto.GL;

public class Gl_Adjustmentjournal_Detail_DTO : DTOBase
{
    public Int64 ajbatchdetailno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? ajbatchno { get; set; }
    public Int64? auditno { get; set; }
    /// <summary>
    /// Decimal keeps base-10 amounts exact, so 0.10m + 0.20m equals 0.30m. credit and debit are
    /// separate non-nullable fields that each default to 0 when unset.
    /// </summary>
    public Decimal credit { get; set; }
    public Decimal debit { get; set; }
    public String description { get; set; }
    public Int64? glaccno { get; set; }
    public DateTime? gldate { get; set; }
    public String note { get; set; }
    public String reference { get; set; }
    /// <summary>
    /// seq is a plain Int32 that starts at 0, and nothing in this class orders lines by it or
    /// checks it.
    /// </summary>
    public Int32 seq { get; set; }
    public Decimal vatamount { get; set; }
    public Int64? vattypeno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
