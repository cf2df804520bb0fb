using System;

namespace Backend.API.v1.dto.GL;

/// <summary>
/// Holds Decimal debit, credit and vatamount for an accountno on one gldate, with separate year_,
/// month_ and day_ integers and optional vatno, vatrekonno, branchno and projectno.
/// </summary>
public class Gl_Summary_Day_DTO : DTOBase
{
    public Int64 glsummaryday_no { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? accountno { get; set; }
    public Decimal debit { get; set; }
    public Decimal credit { get; set; }
    public DateTime? gldate { get; set; }
    /// <summary>
    /// gldate and the year_, month_ and day_ fields are stored separately, and nothing here keeps
    /// them in step; a gldate in month 3 on day 5 pairs with month_ 3 and day_ 5 only if the caller
    /// sets them that way.
    /// </summary>
    public Int32 year_ { get; set; }
    public Int32 month_ { get; set; }
    public Int32 day_ { get; set; }
    public Int64? vatno { get; set; }
    public Int64? vatrekonno { get; set; }
    public Decimal vatamount { get; set; }
    /// <summary>
    /// max_auditno and last_modified are both nullable, so either can carry null.
    /// </summary>
    public Int64? max_auditno { get; set; }
    public DateTime? last_modified { get; set; }
    public Int64? branchno { get; set; }
    public Int64? projectno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
