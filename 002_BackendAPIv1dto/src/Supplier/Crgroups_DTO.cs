/*
 * Holds one group row deriving from DTOBase: long crgroupno, server identifiers, a description and
 * the nullable c_ properties.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Crgroups_DTO : DTOBase
{
    public long crgroupno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public string description { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
