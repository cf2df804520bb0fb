using System;

namespace Backend.API.v1.dto.GL;

/// <summary>
/// Holds one cash-journal detail line with Decimal debit, credit and vatamount; journalno has the
/// same Int64 type as the cash-journal header's journalno but is nullable.
/// </summary>
public class Gl_Cash_Journal_Detail_DTO : DTOBase
{
    public Int64 journaldetailno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? auditno { get; set; }
    public Decimal credit { get; set; }
    public Decimal debit { get; set; }
    public String description { get; set; }
    public Int64? glaccno { get; set; }
    public Int64? journalno { get; set; }
    public String note { get; set; }
    /// <summary>
    /// quantity1 is a whole-number Int32, while quantity2 is a Decimal that can hold fractions, so
    /// values such as 2 and 1.5 fit respectively.
    /// </summary>
    public Int32 quantity1 { get; set; }
    public Decimal quantity2 { get; set; }
    public String reference { get; set; }
    /// <summary>
    /// When unset, sequenceno is 0 and transdate is null.
    /// </summary>
    public Int32 sequenceno { get; set; }
    public DateTime? transdate { get; set; }
    public Decimal vatamount { get; set; }
    public Int64? vattypeno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
