/*
 * Holds one project: a name and description, budget amount and days, start and end dates,
 * category, priority, status and service codes, and optional customer and employee links.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Projects_DTO : DTOBase
    {
        public long projectno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// A decimal, so amounts such as 1234.56 keep their exact decimal fraction without binary
        /// rounding.
        /// </summary>
        public decimal budget_amt { get; set; }
        public int budget_days { get; set; }
        public int categoryno { get; set; }
        /// <summary>
        /// custno and empno are nullable, while the int codes in this class default to 0 on a new
        /// instance.
        /// </summary>
        public long? custno { get; set; }
        public DateTime? datebegin { get; set; }
        public DateTime? dateend { get; set; }
        public string description { get; set; }
        public long? empno { get; set; }
        public int priorityno { get; set; }
        public string project_name { get; set; }
        public int projectstatusno { get; set; }
        public int serviceno { get; set; }
        public DateTime? servicesdate { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
