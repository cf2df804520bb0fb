/*
 * Holds one address row for a nullable creditorno, with three free-text address lines, building
 * and box details, zip fields, nullable city, suburb, province, country and address type numbers,
 * GPS values and the c_ properties.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Crmasteraddress_DTO : DTOBase
{
    public long addressno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    public string add1 { get; set; } 
    public string add2 { get; set; } 
    public string add3 { get; set; } 
    public long? addresstypeno { get; set; } 
    public string boxno { get; set; } 
    public int branchno { get; set; } 
    public string building { get; set; } 
    public string buildingnumber { get; set; } 
    public long? cityno { get; set; } 
    public long? countryno { get; set; } 
    public long? creditorno { get; set; } 
    public string erfno { get; set; } 
    /// <summary>
    /// gpslat and gpslong are strings, so no numeric range or format is enforced here.
    /// </summary>
    public string gpslat { get; set; } 
    public string gpslong { get; set; } 
    public long? provinceno { get; set; } 
    public int serverno { get; set; } 
    public long? subburbno { get; set; } 
    public string zipcode { get; set; } 
    public string zipstreet { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
