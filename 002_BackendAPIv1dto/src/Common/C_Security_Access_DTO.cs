/*
 * Holds one access grant that ties an optional security object to an optional security group with
 * view, create, edit and delete flags plus own-only and restricted variants.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Security_Access_DTO : DTOBase
    {
        public long secaccessno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// Nullable longs of the same type as secobno in C_Security_Object_DTO and secgroupno in
        /// C_Security_Group_DTO.
        /// </summary>
        public long? secobno { get; set; }
        public long? secgroupno { get; set; }
        /// <summary>
        /// All seven flags are plain bools and start false on a new instance.
        /// </summary>
        public bool can_view { get; set; }
        public bool can_create { get; set; }
        public bool can_delete { get; set; }
        public bool can_edit { get; set; }
        public bool can_view_own { get; set; }
        public bool edit_restricted { get; set; }
        public bool can_view_restricted { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
