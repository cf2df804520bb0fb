/*
 * Holds one job line as auto-properties on a DTOBase subclass, with no logic; every price,
 * quantity and total is a separately settable decimal, so the line's arithmetic is done by whoever
 * fills it.
 */
using Backend.API.v1.dto;
using System;

namespace Backend.API.v1.dto.Jobcard_
{
#nullable enable
    public class Jobdetails_DTO : DTOBase
    {
        public long jobdetailno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// branchno is a non-nullable int, unlike the Int64? references, so an unset value is 0 and
        /// values above Int32.MaxValue cannot be held.
        /// </summary>
        public int branchno { get; set; }
        public decimal costprice { get; set; }
        public string? description { get; set; }
        public decimal discount_amt { get; set; }
        public decimal discount_perc { get; set; }
        public DateTime? editdate { get; set; }
        public Int64? jobno { get; set; }
        /// <summary>
        /// Nothing here ties linetotal_exc to quantity times unitprice_exc; with quantity 2 and
        /// unitprice_exc 10, a linetotal_exc of 25 would still be accepted.
        /// </summary>
        public decimal linetotal_exc { get; set; }
        public decimal linetotal_inc { get; set; }
        public decimal quantity { get; set; }
        public decimal quantity_allocated { get; set; }
        public int serverno { get; set; }
        public Int64? stock_unitno { get; set; }
        public Int64? stockno { get; set; }
        public decimal unitprice_exc { get; set; }
        public decimal unitprice_inc { get; set; }
        public Int64? usereditno { get; set; }
        public decimal vatamount { get; set; }
        public Int64? vatno { get; set; }
        public bool is_grouper { get; set; }
        public string? group_heading { get; set; }
        /// <summary>
        /// orderer defaults to 0, so lines built without it all share that value.
        /// </summary>
        public int orderer { get; set; }
        public string? description_long { get; set; }
        public Int64? sending_warehouseno { get; set; }
        public Int64? customerequipmentno { get; set; }
        public string? lot_reference { get; set; }
        public Int64? lotno { get; set; }
        public bool is_return { get; set; }
        public Int64? inv_rule_actionno { get; set; }
        public bool is_tradein { get; set; }
        public Int64? added_by_empno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
