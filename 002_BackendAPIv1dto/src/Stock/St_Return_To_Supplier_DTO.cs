/*
 * Carries the header of one record keyed by rtsno, a name that St_Return_To_Supplier_Detail_DTO,
 * St_Return_To_Supplier_Image_DTO and St_Serial_Number_DTO repeat. It can point at a supplier, a
 * customer, a receiving record and a job through nullable long references, and also stores
 * customer_name and customer_contact as text, which nothing keeps in line with custno. Flags such
 * as sent, returned and is_pending are independent bools, so the class permits any mix of them.
 */
using System;

namespace Backend.API.v1.dto.Stock
{
    public class St_Return_To_Supplier_DTO : DTOBase
    {
        public long rtsno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? auditno { get; set; }
        public decimal courier_amount_exc { get; set; }
        public decimal courier_amount_inc { get; set; }
        public decimal courier_amount_vat { get; set; }
        /// <summary>
        /// courier_waybill_date is nullable, so a waybill number can be present with no date.
        /// </summary>
        public DateTime? courier_waybill_date { get; set; }
        public string courier_waybillno { get; set; }
        public long? courierno { get; set; }
        public long? custno { get; set; }
        public string customer_contact { get; set; }
        public string customer_name { get; set; }
        public DateTime? datum { get; set; }
        public string description { get; set; }
        public long? edit_userno { get; set; }
        public long? empno { get; set; }
        public long? grvno { get; set; }
        public bool is_letter_alone { get; set; }
        public long? jobno { get; set; }
        public string note { get; set; }
        public bool returned { get; set; }
        public bool sent { get; set; }
        public DateTime? supplier_docdate { get; set; }
        public string supplier_docno { get; set; }
        public long? supplierno { get; set; }
        public decimal total_exc { get; set; }
        public decimal total_inc { get; set; }
        public decimal vat_amount { get; set; }
        public long? branchno { get; set; }
        public long? sending_warehouseno { get; set; }
        public long? projectno { get; set; }
        public bool is_pending { get; set; }
        public bool custom_bool_1 { get; set; }
        public bool custom_bool_2 { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
