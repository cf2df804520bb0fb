/*
 * Holds one journal header row deriving from DTOBase, with nullable auditno, branchno, edituserno
 * and projectno, completed and reversed flags, a jtype string and the c_ properties.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Cr_Journal_DTO : DTOBase
{
    public long crjrnlno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public long? auditno { get; set; } 
    public long? branchno { get; set; } 
    /// <summary>
    /// companyno and locationno are plain int, so an unset value reads as 0 rather than null.
    /// </summary>
    public int companyno { get; set; } 
    public bool completed { get; set; } 
    public string description { get; set; } 
    public DateTime? editdate { get; set; } 
    public long? edituserno { get; set; } 
    public string jtype { get; set; } 
    public int locationno { get; set; } 
    public bool reversed { get; set; } 
    public long? projectno { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
