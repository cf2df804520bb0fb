/*
 * Holds one status row with a long status2no, description, nota, server identifiers and the
 * nullable c_ properties.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Crstatus2_DTO : DTOBase
{
    public long status2no { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public string description { get; set; } 
    public string nota { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
