/*
 * Holds one report-to-print entry: description, owner empno, report code and type, filter and
 * column settings as strings, a form name, a preset flag and hash, and four int when fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Reportstoprint_DTO : DTOBase
    {
        public long reportno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string description { get; set; }
        public int empno { get; set; }
        public string fieldstoshow { get; set; }
        public string reportcode { get; set; }
        public string reporttype { get; set; }
        public string tablefilter { get; set; }
        /// <summary>
        /// Four separate ints; a new instance holds 0 in each, and nothing here checks their
        /// ranges.
        /// </summary>
        public int whendaily { get; set; }
        public int whenmonthly { get; set; }
        public int whenweekly { get; set; }
        public int whenyearly { get; set; }
        public string formname { get; set; }
        public string column_props { get; set; }
        /// <summary>
        /// is_preset defaults to false; preset_hash is a separate string and is not derived from
        /// the other fields here.
        /// </summary>
        public bool is_preset { get; set; }
        public string preset_hash { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
