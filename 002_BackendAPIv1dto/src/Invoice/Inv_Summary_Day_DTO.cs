using System;

namespace Backend.API.v1.dto.Invoice;

/// <summary>
/// Holds Decimal quantity, turnover and profit for a stockno and warehouseno on one datum, with
/// year_, month_ and day_ stored as separate integers.
/// </summary>
public class Inv_Summary_Day_DTO : DTOBase
{
    public Int64 invsummaryday_no { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int32 year_ { get; set; }
    public Int32 month_ { get; set; }
    public Int32 day_ { get; set; }
    public DateTime? datum { get; set; }
    public Decimal quantity { get; set; }
    /// <summary>
    /// turnover and profit are stored independently; profit is not computed from turnover here, and
    /// either can be negative.
    /// </summary>
    public Decimal turnover { get; set; }
    public Decimal profit { get; set; }
    public Int64? stockno { get; set; }
    public Int64? warehouseno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
