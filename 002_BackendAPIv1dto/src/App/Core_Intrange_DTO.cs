/*
 * Wraps a single int number in a DTOBase subclass.
 */
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.App
{
    public class Core_Intrange_DTO : DTOBase
    {
        public int number { get; set; }
    }
}
