/*
 * Holds one link row keyed by joborderlinkno whose three nullable long fields, orderdetailno,
 * jobcardno and jobdetailno, can each be null; the class neither checks them nor prevents two rows
 * naming the same three values.
 */
using System;

namespace Backend.API.v1.dto.Stock
{
    public class St_Order_Lnkdetailjobcard_DTO : DTOBase
    {
        public long joborderlinkno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? orderdetailno { get; set; }
        public long? jobcardno { get; set; }
        public long? jobdetailno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
