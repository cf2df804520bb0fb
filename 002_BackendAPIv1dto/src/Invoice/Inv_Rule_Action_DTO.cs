using System;

namespace Backend.API.v1.dto.Invoice;

/// <summary>
/// Holds one invoice-rule action tied by the nullable ruleno, with an optional add_stockno, line
/// and total discount percentages, a line_description and a line_quantity.
/// </summary>
public class Inv_Rule_Action_DTO : DTOBase
{
    public Int64 ruleactionno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? ruleno { get; set; }
    public Int64? add_stockno { get; set; }
    /// <summary>
    /// The percentages are Decimal with no scale set here, so whether 10 or 0.10 stands for ten
    /// percent is decided by the reader.
    /// </summary>
    public Decimal line_discount_perc { get; set; }
    public String line_description { get; set; }
    public Decimal total_discount_perc { get; set; }
    public Decimal line_quantity { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
