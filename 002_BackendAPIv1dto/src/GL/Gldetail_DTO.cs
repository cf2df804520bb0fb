using System;

namespace Backend.API.v1.dto.GL;

/// <summary>
/// Holds one general-ledger line: Decimal debit, credit and vatamount on an accountno for a gldate,
/// along with auditno, reference and description, the reversal fields, and the reconciled and
/// exported state.
/// </summary>
public class Gldetail_DTO : DTOBase
{
    public Int64 detailno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? accountno { get; set; }
    public Int64? auditno { get; set; }
    public Int64? branchno { get; set; }
    /// <summary>
    /// createdate, editdate and gldate are three separate nullable DateTime values, and none is
    /// derived from another here.
    /// </summary>
    public DateTime? createdate { get; set; }
    public Decimal credit { get; set; }
    public Int64? dbcrno { get; set; }
    public Decimal debit { get; set; }
    public String description { get; set; }
    public Int64? docrefno { get; set; }
    public Int32 seqno { get; set; }
    public DateTime? editdate { get; set; }
    /// <summary>
    /// exported is an Int32, not a Boolean, so it can hold values other than 0 and 1.
    /// </summary>
    public Int32 exported { get; set; }
    public DateTime? gldate { get; set; }
    /// <summary>
    /// module_ is a free String with no allowed set defined here.
    /// </summary>
    public String module_ { get; set; }
    public String nota { get; set; }
    public Boolean reconciled { get; set; }
    public String reference { get; set; }
    /// <summary>
    /// reversal_for_auditno and reversed_by_auditno are non-nullable Int32 while auditno is a
    /// nullable Int64, so these two default to 0 rather than null and hold values only up to
    /// 2,147,483,647.
    /// </summary>
    public Int32 reversal_for_auditno { get; set; }
    public Int32 reversed_by_auditno { get; set; }
    public Int32 serverno { get; set; }
    public Int64? usereditno { get; set; }
    public Decimal vatamount { get; set; }
    public Int64? vatno { get; set; }
    public Int64? vatrekonno { get; set; }
    public Int64? projectno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
