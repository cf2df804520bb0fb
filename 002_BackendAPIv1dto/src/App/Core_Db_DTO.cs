/*
 * Holds one database version record, with a long coredbno, int version numbers and a nullable
 * timestamp, as settable properties.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.App
{
    public class Core_Db_DTO : DTOBase
    {
        public long coredbno { get; set; }
        public int version_i { get; set; }
        public DateTime? version_ts { get; set; }
        public int version_mayor { get; set; }
    }
}
