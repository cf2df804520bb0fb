/*
 * Carries a stored document or image with its raw bytes, name, type, tag and an ordering value.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Document_Image_DTO : DTOBase
    {
        public Int64 docimgno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String name { get; set; }
        public String description { get; set; }
        /// <summary>
        /// bits holds the whole content as a byte array that is null until assigned, and is_image
        /// is a separate flag not derived from bits or type.
        /// </summary>
        public Byte[] bits { get; set; }
        public Boolean is_image { get; set; }
        public String type { get; set; }
        public String tag { get; set; }
        public String web_remotehash { get; set; }
        /// <summary>
        /// orderer is a non-nullable Int32 that defaults to 0.
        /// </summary>
        public Int32 orderer { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
