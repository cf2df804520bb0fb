/*
 * Holds one bank record: name, accountnumber and matching strings, an optional glaccountno, an
 * is_active flag and an Int32 orderer.
 */
using System;

namespace Backend.API.v1.dto.GL;

public class Gl_Bank_DTO : DTOBase
{
    public Int64 bankno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    public Int64? glaccountno { get; set; }
    public String name { get; set; }
    public String accountnumber { get; set; }
    public String matching { get; set; }
    /// <summary>
    /// is_active defaults to false, so a freshly constructed instance reads as inactive until it is
    /// set.
    /// </summary>
    public Boolean is_active { get; set; }
    public Int32 orderer { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
