/*
 * Carries an important-numbers entry with a branchno, description, filename, editdate and
 * usereditno.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Importantnumbers_DTO : DTOBase
    {
        public Int64 i_no { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public Int64? branchno { get; set; }
        public String description { get; set; }
        public DateTime? editdate { get; set; }
        public String filename { get; set; }
        /// <summary>
        /// onlymyself is a plain Boolean that defaults to false, and this class does not use it to
        /// filter anything.
        /// </summary>
        public Boolean onlymyself { get; set; }
        public Int64? usereditno { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
