using System;

namespace Backend.API.v1.dto.Invoice;

/// <summary>
/// Holds one invoice rule header with name, minimum_total, invoicetype, priority, weborder,
/// requirement_operator, an optional branchno and a match_only_once flag.
/// </summary>
public class Inv_Rule_DTO : DTOBase
{
    public Int64 ruleno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public String name { get; set; }
    public Decimal minimum_total { get; set; }
    public String invoicetype { get; set; }
    /// <summary>
    /// priority is an Int32 that defaults to 0, and nothing here orders rules by it.
    /// </summary>
    public Int32 priority { get; set; }
    public String weborder { get; set; }
    /// <summary>
    /// requirement_operator is a free String with no allowed set defined here.
    /// </summary>
    public String requirement_operator { get; set; }
    public Int64? branchno { get; set; }
    public Boolean match_only_once { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
