using System;

namespace Backend.API.v1.dto.Invoice;

/// <summary>
/// Holds one pairing of a tillno with an employeeno, both nullable Int64, alongside the server_ and
/// c_ fields shared with most classes here.
/// </summary>
public class Inv_Till_Employee_DTO : DTOBase
{
    public Int64 tillempno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? tillno { get; set; }
    public Int64? employeeno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
