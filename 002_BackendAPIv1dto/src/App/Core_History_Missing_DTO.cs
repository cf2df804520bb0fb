/*
 * Holds a table name and a key kept as text, with an int id, as plain settable properties.
 */
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.App
{
    public class Core_History_Missing_DTO : DTOBase
    {
        public int historymissingno { get; set; }
        public string tblname { get; set; }
        public string tblpk { get; set; }
    }
}
