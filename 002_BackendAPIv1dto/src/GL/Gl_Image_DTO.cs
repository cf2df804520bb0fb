using System;

namespace Backend.API.v1.dto.GL;

/// <summary>
/// Holds one image link record with docimgno and the optional numbers ajno, cjno, bankdetailno,
/// banktransno, auditno and gldetailno, each a nullable Int64.
/// </summary>
public class Gl_Image_DTO : DTOBase
{
    public Int64 glimageno { get; set; }
    public Int32 server_idno { get; set; }
    public Int64 server_pk { get; set; }
    /// <summary>
    /// The class does not require exactly one of these to be set; any combination, including all
    /// null, can be stored.
    /// </summary>
    public Int64? ajno { get; set; }
    public Int64? cjno { get; set; }
    public Int64? bankdetailno { get; set; }
    public Int64? banktransno { get; set; }
    public Int64? auditno { get; set; }
    public Int64? gldetailno { get; set; }
    public Int64? docimgno { get; set; }
    public DateTime? c_modified { get; set; }
    public DateTime? c_created { get; set; }
    public Int64? c_version { get; set; }
    public String c_hash { get; set; }
}
