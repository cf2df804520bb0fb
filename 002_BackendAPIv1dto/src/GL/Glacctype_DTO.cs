using System;

namespace Backend.API.v1.dto.GL;

/// <summary>
/// Holds one account-type row whose acctype is a String; unlike most classes here, it has no
/// server_idno or server_pk fields.
/// </summary>
public class Glacctype_DTO : DTOBase
{
    public String acctype { get; set; }
    public String accesskey { get; set; }
    public String accountingtype { get; set; }
    public String description { get; set; }
    /// <summary>
    /// link is a plain Int32 that defaults to 0.
    /// </summary>
    public Int32 link { get; set; }
    public String nota { get; set; }
    public Int32 sorter { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
