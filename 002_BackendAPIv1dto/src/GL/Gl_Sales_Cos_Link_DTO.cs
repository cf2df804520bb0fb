using System;

namespace Backend.API.v1.dto.GL;

/// <summary>
/// Holds one pairing of a salesaccountno with a cosaccountno, both nullable Int64, plus a
/// groupingdescription and an Int32 sorter.
/// </summary>
public class Gl_Sales_Cos_Link_DTO : DTOBase
{
    public Int64 linkno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? cosaccountno { get; set; }
    public String groupingdescription { get; set; }
    public Int64? salesaccountno { get; set; }
    /// <summary>
    /// sorter defaults to 0, so all unset rows share the same value.
    /// </summary>
    public Int32 sorter { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
