using System;

namespace Backend.API.v1.dto.GL;

/// <summary>
/// Holds one GL account with a String acctypeno, a nullable parentaccno of the same Int64 type as
/// accountno, a c_path string, allowpost, locked and reconcilable flags, and a sorter.
/// </summary>
public class Glaccount_DTO : DTOBase
{
    public Int64 accountno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    /// <summary>
    /// acctypeno is a String, not a number, and has the same type as acctype in the account-type
    /// class.
    /// </summary>
    public String acctypeno { get; set; }
    public Boolean allowpost { get; set; }
    public String c_path { get; set; }
    public String description { get; set; }
    public Boolean locked { get; set; }
    public Int64? parentaccno { get; set; }
    public Boolean reconcilable { get; set; }
    public Int32 sorter { get; set; }
    public Int64? vatdefaultno { get; set; }
    public String accountcode { get; set; }
    /// <summary>
    /// restrict_to_securitygroupno is nullable, so null stays distinct from 0.
    /// </summary>
    public Int64? restrict_to_securitygroupno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
