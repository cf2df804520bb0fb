/*
 * Holds one recon description row with a long crrekonno, recondesc text, a nullable recongroupno,
 * an is_plus flag that starts false, and the c_ properties.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Crrecondescriptions_DTO : DTOBase
{
    public long crrekonno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public string recondesc { get; set; } 
    public long? recongroupno { get; set; } 
    public bool is_plus { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
