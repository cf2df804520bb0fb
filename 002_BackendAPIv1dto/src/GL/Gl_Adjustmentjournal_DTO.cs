/*
 * Holds one adjustment-journal record as public settable properties on a DTOBase subclass; nothing
 * in the class validates the values or relates them to each other, so any such rule rests with the
 * code that fills or reads it.
 */
using System;

namespace Backend.API.v1.dto.GL;

public class Gl_Adjustmentjournal_DTO : DTOBase
{
    public Int64 ajno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? branchno { get; set; }
    public Int32 companyno { get; set; }
    /// <summary>
    /// completed and reversed are non-nullable Booleans, so both start false on a new instance, and
    /// an unset flag cannot be told apart from false.
    /// </summary>
    public Boolean completed { get; set; }
    public String description { get; set; }
    public DateTime? editdate { get; set; }
    public Int64? edituserno { get; set; }
    public Int32 locationno { get; set; }
    public Int64? projectno { get; set; }
    public Boolean reversed { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
