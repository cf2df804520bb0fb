/*
 * Carries an import record that pairs an external key, a source and a table name with a long list
 * of nullable Int64 numbers. It holds no logic. Which of those numbers are filled, and whether
 * more than one is, is decided entirely by the code that builds the object.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Import_DTO : DTOBase
    {
        public Int64 importno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        /// <summary>
        /// extprikey is a free string, whereas prikey is a non-nullable Int32 that defaults to 0.
        /// </summary>
        public String extprikey { get; set; }
        public Int32 prikey { get; set; }
        public String source { get; set; }
        public String tbl { get; set; }
        /// <summary>
        /// Each nullable number from here down stays null rather than 0 when not assigned, so an
        /// unused one is distinguishable from a zero value.
        /// </summary>
        public Int64? dbcontactdetail_no { get; set; }
        public Int64? dbconversations_no { get; set; }
        public Int64? dbmaster_no { get; set; }
        public Int64? dbmasteraddress_no { get; set; }
        public Int64? employees_no { get; set; }
        public Int64? gldetail_no { get; set; }
        public Int64? glaccount_no { get; set; }
        public Int64? stgroup_no { get; set; }
        public Int64? stmaster_no { get; set; }
        public Int64? crmaster_no { get; set; }
        public Int64? crmasteraddress_no { get; set; }
        public Int64? crcontactdetail_no { get; set; }
        public Int64? inv_invoice_no { get; set; }
        public Int64? inv_invoice_detail_no { get; set; }
        public Int64? dbdetail_no { get; set; }
        public Int64? crdetail_no { get; set; }
        public Int64? inv_recur_invoice_no { get; set; }
        public Int64? inv_recur_invoice_detail_no { get; set; }
        public Int64? dbcrapplication_no { get; set; }
        public Int64? st_multiple_barcode_no { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
