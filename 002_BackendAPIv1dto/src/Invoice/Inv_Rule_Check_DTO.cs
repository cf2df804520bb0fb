using System;

namespace Backend.API.v1.dto.Invoice;

/// <summary>
/// Holds one rule check tied by ruleno, with nullable groupno and stockno, a Decimal quantity, and
/// rule_type and rule_args strings.
/// </summary>
public class Inv_Rule_Check_DTO : DTOBase
{
    public Int64 rulecheckno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? ruleno { get; set; }
    public Int64? groupno { get; set; }
    public Int64? stockno { get; set; }
    public Decimal quantity { get; set; }
    /// <summary>
    /// rule_type and rule_args are plain strings, and their format is not parsed or checked in this
    /// class.
    /// </summary>
    public String rule_type { get; set; }
    public String rule_args { get; set; }
    /// <summary>
    /// is_subgroup defaults to false.
    /// </summary>
    public Boolean is_subgroup { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
