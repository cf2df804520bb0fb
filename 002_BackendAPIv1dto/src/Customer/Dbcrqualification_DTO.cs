/*
 * Pairs a qualification string with an integer points value under qualificationno; this long key
 * shares its name with the int qualificationno on Dbcrapplication_DTO, although the two types
 * differ.
 */
using System;
namespace Backend.API.v1.dto.Customer
{
    public class Dbcrqualification_DTO : DTOBase
    {
        public long qualificationno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public int points { get; set; }
        public string qualification { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
