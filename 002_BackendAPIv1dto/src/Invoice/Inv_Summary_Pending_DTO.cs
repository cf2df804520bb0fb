using System;

namespace Backend.API.v1.dto.Invoice;

/// <summary>
/// Holds only a key and an optional invoiceno or creditnoteno, without the server_ or c_ fields the
/// other classes carry.
/// </summary>
public class Inv_Summary_Pending_DTO : DTOBase
{
    public Int64 invsummarypending_no { get; set; }
    public Int64? invoiceno { get; set; }
    public Int64? creditnoteno { get; set; }
}
