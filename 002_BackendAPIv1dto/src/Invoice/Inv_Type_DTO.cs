using System;

namespace Backend.API.v1.dto.Invoice;

/// <summary>
/// Holds one invoice type as a typeno with typedescription and nota strings, plus the server_ and
/// c_ fields; both strings default to null.
/// </summary>
public class Inv_Type_DTO : DTOBase
{
    public Int64 typeno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public String nota { get; set; }
    public String typedescription { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
