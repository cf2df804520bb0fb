/*
 * Holds one contact row with name, cellno, emailaddress, an allowemail flag, nota, a photo byte
 * array and several int codes such as designation, funksies, title and typeno.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Crcontactdetail_DTO : DTOBase
{
    public long contactno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public bool allowemail { get; set; } 
    public int branchno { get; set; } 
    public string cellno { get; set; } 
    public int creditorno { get; set; } 
    public int designation { get; set; } 
    public string emailaddress { get; set; } 
    public int funksies { get; set; } 
    public string name { get; set; } 
    public string nota { get; set; } 
    /// <summary>
    /// An array reference, null by default; copying this object copies the reference, so both
    /// copies share one array.
    /// </summary>
    public byte[] photo { get; set; } 
    public int serverno { get; set; } 
    public int statusno { get; set; } 
    public int title { get; set; } 
    public int typeno { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
