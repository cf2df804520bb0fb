/*
 * Holds one contact for a nullable supplierno, with name, cellno, emailaddress, nullable
 * designationno, nota and the c_ properties; designationno is long? here, unlike the int
 * designation on Crcontactdetail_DTO.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Crmaster_Contact_DTO : DTOBase
{
    public long contactno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public long? supplierno { get; set; } 
    public string name { get; set; } 
    public string cellno { get; set; } 
    public string emailaddress { get; set; } 
    public long? designationno { get; set; } 
    public string nota { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
