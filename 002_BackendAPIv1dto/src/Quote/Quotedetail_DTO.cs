/*
 * Holds one line of a quote, with the nullable quoteno matching Quote_DTO's key by name, and
 * prices carried both with and without tax as decimals. The class computes nothing: line totals,
 * unit prices, vatamount and discount_perc are stored side by side, so code that edits quantity or
 * a price must refresh the dependent totals itself.
 */
using System;

namespace Backend.API.v1.dto.Quote
{
    public class Quotedetail_DTO : DTOBase
    {
        public long quotedetailno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public decimal costprice { get; set; }
        public string description { get; set; }
        public decimal discount_perc { get; set; }
        public decimal linetotal_exc { get; set; }
        public decimal linetotal_inc { get; set; }
        public string lookupcode { get; set; }
        public string note { get; set; }
        /// <summary>
        /// orderer is a plain int with no uniqueness rule here; two lines can share a value, and
        /// unset lines read 0.
        /// </summary>
        public int orderer { get; set; }
        public decimal quantity { get; set; }
        public long? quoteno { get; set; }
        public long? stock_unitno { get; set; }
        public long? stockno { get; set; }
        public decimal unitprice_exc { get; set; }
        public decimal unitprice_inc { get; set; }
        public decimal vatamount { get; set; }
        public long? vattypeno { get; set; }
        public bool is_won { get; set; }
        public bool is_grouper { get; set; }
        public string group_heading { get; set; }
        public string description_long { get; set; }
        public long? sending_warehouseno { get; set; }
        public bool is_return { get; set; }
        public long? inv_rule_actionno { get; set; }
        public bool is_tradein { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
