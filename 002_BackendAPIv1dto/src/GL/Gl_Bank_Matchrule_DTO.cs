/*
 * Holds one bank match rule: a match_description string and an optional match_bankno, plus
 * nullable customerno, supplierno, glaccountno, branchno, projectno and vattypeno values and
 * description and reference strings.
 */
using System;

namespace Backend.API.v1.dto.GL;

public class Gl_Bank_Matchrule_DTO : DTOBase
{
    public Int64 ruleno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    /// <summary>
    /// String properties default to null, so an unset match_description is null rather than empty.
    /// </summary>
    public String match_description { get; set; }
    public Int64? match_bankno { get; set; }
    public Int64? customerno { get; set; }
    public Int64? supplierno { get; set; }
    public Int64? glaccountno { get; set; }
    public String description { get; set; }
    public String reference { get; set; }
    public Int64? branchno { get; set; }
    public Int64? projectno { get; set; }
    public Int64? vattypeno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
