/*
 * Holds one recon group description row: long recongroup, server identifiers, recongroupdesc text
 * and the nullable c_ properties.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Crrecongroupdescriptions_DTO : DTOBase
{
    public long recongroup { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public string recongroupdesc { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
