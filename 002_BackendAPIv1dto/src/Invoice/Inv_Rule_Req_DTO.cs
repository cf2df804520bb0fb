using System;

namespace Backend.API.v1.dto.Invoice;

/// <summary>
/// Holds one rule requirement tied by ruleno, with nullable groupno and stockno and an is_subgroup
/// flag.
/// </summary>
public class Inv_Rule_Req_DTO : DTOBase
{
    public Int64 rulereqno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? ruleno { get; set; }
    public Int64? groupno { get; set; }
    /// <summary>
    /// groupno and stockno can both be set or both be null at once; the class does not choose
    /// between them.
    /// </summary>
    public Boolean is_subgroup { get; set; }
    public Int64? stockno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
