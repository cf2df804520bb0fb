/*
 * Pairs an age string with an integer points value under dbcrageno; points is a plain int that
 * defaults to 0 and has no range check.
 */
using System;
namespace Backend.API.v1.dto.Customer
{
    public class Dbcrage_DTO : DTOBase
    {
        public long dbcrageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public string age { get; set; }
        public int points { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
