/*
 * Holds a Decimal target together with the glaccno, year_, month_ and optional branchno it belongs
 * to.
 */
using System;

namespace Backend.API.v1.dto.GL;

public class Gl_Budget_DTO : DTOBase
{
    public Int64 glbudgetno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? glaccno { get; set; }
    /// <summary>
    /// year_ and month_ are plain Int32 with no range check, so a month_ of 0 or 13 is accepted
    /// here.
    /// </summary>
    public Int32 year_ { get; set; }
    public Int32 month_ { get; set; }
    public Decimal target { get; set; }
    public Int64? branchno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
