/*
 * Holds one row pairing a nullable cr_reconno with a nullable docimgno, plus server identifiers
 * and the c_ properties.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Cr_Recon_Image_DTO : DTOBase
{
    public long crreconimageno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public long? cr_reconno { get; set; } 
    public long? docimgno { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
