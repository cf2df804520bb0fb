/*
 * Holds one supplier statement line with detailno, nullable supplierno and cr_reconno, a
 * reference, separate decimal debit and credit, an allocationnote and a nullable datum.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Cr_Supplierstatement_Detail_DTO : DTOBase
{
    public long detailno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public long? supplierno { get; set; } 
    public long? cr_reconno { get; set; } 
    public string reference { get; set; } 
    public decimal debit { get; set; } 
    public decimal credit { get; set; } 
    public string allocationnote { get; set; } 
    public DateTime? datum { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
