/*
 * Holds one recon detail row with nullable crdetailno, crrekonno and cr_reconno; the last two are
 * distinct properties despite their similar names.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Cr_Recon_Detail_DTO : DTOBase
{
    public long cr_recon_detailno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public long? crdetailno { get; set; } 
    public long? crrekonno { get; set; } 
    public long? cr_reconno { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
