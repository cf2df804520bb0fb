/*
 * Carries the header of one order keyed by orderno, a name that St_Order_Detail_DTO,
 * St_Order_Image_DTO and St_Goods_Receiving_DTO repeat. Its state is spread over independent flags
 * (is_ordered, is_arrived, is_arrived_partial, is_cancelled, is_approved, is_rfq) that the class
 * never cross-checks, so any combination, including arrived and cancelled together, can be set.
 * Totals are stored decimals, not derived from detail lines.
 */
namespace Backend.API.v1.dto.Stock
{
    using System;

    public class St_Order_DTO : DTOBase
    {
        public long orderno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? edit_userno { get; set; }
        public long? empno { get; set; }
        public bool is_arrived { get; set; }
        public bool is_arrived_partial { get; set; }
        public bool is_ordered { get; set; }
        public string note { get; set; }
        public DateTime? ordered_date { get; set; }
        public long? supplierno { get; set; }
        public decimal total_exc { get; set; }
        public decimal total_inc { get; set; }
        public decimal vat_amount { get; set; }
        public long? branchno { get; set; }
        public DateTime? estimated_time_arrival { get; set; }
        public bool is_supporting_docs_received { get; set; }
        public bool is_cancelled { get; set; }
        public bool is_approved { get; set; }
        public long? projectno { get; set; }
        public string internalnote { get; set; }
        /// <summary>
        /// custom_bool1 to custom_bool3 are plain bools that default to false; the class gives them
        /// no meaning.
        /// </summary>
        public bool custom_bool1 { get; set; }
        public bool custom_bool2 { get; set; }
        public bool custom_bool3 { get; set; }
        public bool is_rfq { get; set; }
        public long? warehouseno { get; set; }
        public DateTime? created_date { get; set; }
        public long? brisavex_customerno { get; set; }
        public bool is_brisavex_ready { get; set; }
        public long? prodrunno { get; set; }
        public long? jobcardno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
