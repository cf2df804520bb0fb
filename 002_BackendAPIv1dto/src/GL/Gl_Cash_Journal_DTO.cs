using System;

namespace Backend.API.v1.dto.GL;

/// <summary>
/// Holds one cash-journal header; its fields repeat most of the adjustment-journal class, drop
/// reversed, and add glaccountno, jtype, tillno and is_approved.
/// </summary>
public class Gl_Cash_Journal_DTO : DTOBase
{
    public Int64 journalno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? branchno { get; set; }
    public Int32 companyno { get; set; }
    public Boolean completed { get; set; }
    public String description { get; set; }
    public DateTime? editdate { get; set; }
    public Int64? edituserno { get; set; }
    public Int64? glaccountno { get; set; }
    /// <summary>
    /// jtype is a free String, and no set of allowed values is defined here.
    /// </summary>
    public String jtype { get; set; }
    public Int32 locationno { get; set; }
    public Int64? projectno { get; set; }
    public Int64? tillno { get; set; }
    /// <summary>
    /// completed and is_approved are separate Booleans, both false on a new instance, and nothing
    /// here ties one to the other.
    /// </summary>
    public Boolean is_approved { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
