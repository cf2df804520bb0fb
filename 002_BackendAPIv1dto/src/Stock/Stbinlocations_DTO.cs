/*
 * Holds one bin location row deriving from DTOBase: a long groupno, server identifiers,
 * description, nullable parentno, decimal square_meter and the nullable c_ properties.
 */
using System;

namespace Backend.API.v1.dto.Stock;

public class Stbinlocations_DTO : DTOBase
{
    public long groupno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public string description { get; set; } 
    public long? parentno { get; set; } 
    public decimal square_meter { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
