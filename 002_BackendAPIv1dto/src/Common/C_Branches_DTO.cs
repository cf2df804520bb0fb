/*
 * Carries one branch's full profile as flat settable properties on a DTOBase subclass: addresses,
 * contact emails, registration numbers, fiscal dates, images, and warehouse and report numbers. No
 * member computes or validates anything. Consistency between related fields, such as fiscalstart
 * coming before fiscalend, therefore depends entirely on whatever fills the object.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Branches_DTO : DTOBase
    {
        public Int64 branchno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String add1 { get; set; }
        public String add2 { get; set; }
        public String add3 { get; set; }
        public String boxno { get; set; }
        public String branch_name { get; set; }
        public String building { get; set; }
        /// <summary>
        /// cityno, countryno, provinceno and suburbno are nullable Int64 values, so an unset
        /// location part stays null rather than 0.
        /// </summary>
        public Int64? cityno { get; set; }
        public String companyreg { get; set; }
        public Int64? countryno { get; set; }
        public String custom1 { get; set; }
        public String custom2 { get; set; }
        public String custom3 { get; set; }
        public DateTime? editdate { get; set; }
        public String emailaccounts { get; set; }
        public String emailgeneral { get; set; }
        public String emailsales { get; set; }
        public String emailsupport { get; set; }
        public String fax { get; set; }
        /// <summary>
        /// fiscalend and fiscalstart are independent nullable dates, and neither is derived from
        /// the other.
        /// </summary>
        public DateTime? fiscalend { get; set; }
        public DateTime? fiscalstart { get; set; }
        /// <summary>
        /// gpslat and gpslong are strings rather than numbers, so this class never parses them into
        /// coordinates.
        /// </summary>
        public String gpslat { get; set; }
        public String gpslong { get; set; }
        /// <summary>
        /// logo and the report image members are byte arrays that default to null, and each setter
        /// stores the reference to the array it is given.
        /// </summary>
        public Byte[] logo { get; set; }
        public Byte[] report_header_image { get; set; }
        public Byte[] report_header_slip_image { get; set; }
        public Int64? provinceno { get; set; }
        public String registeredname { get; set; }
        public String sdl { get; set; }
        /// <summary>
        /// serverno is a non-nullable Int32, so it reads 0 when never assigned.
        /// </summary>
        public Int32 serverno { get; set; }
        public Int64? suburbno { get; set; }
        public String tel1 { get; set; }
        public String tel2 { get; set; }
        public String tradingname { get; set; }
        public String uif { get; set; }
        public Int64? usereditno { get; set; }
        public String vat { get; set; }
        public String webaddress { get; set; }
        public String zipboxes { get; set; }
        public String zipstreet { get; set; }
        public Byte[] report_footer_image { get; set; }
        public Int64? warehouseno { get; set; }
        /// <summary>
        /// pricelevel is non-nullable and defaults to 0, unlike the nullable warehouse and report
        /// numbers around it.
        /// </summary>
        public Int32 pricelevel { get; set; }
        public Int64? custom_report_headerno { get; set; }
        public Int64? custom_report_footerno { get; set; }
        public Int64? regional_warehouseno { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
