/*
 * Holds one discount row in the Supplier namespace: crdiscountno, server identifiers, nullable
 * supplierno and glaccountno, description, nota, decimal discount_percentage and the nullable c_
 * properties.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Cr_Discount_DTO : DTOBase
{
    public long crdiscountno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public long? supplierno { get; set; } 
    public string description { get; set; } 
    public string nota { get; set; } 
    public long? glaccountno { get; set; } 
    public decimal discount_percentage { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
