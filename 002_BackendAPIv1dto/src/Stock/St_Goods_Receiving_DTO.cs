/*
 * Carries the header of one receiving record keyed by grvno, a name that the Detail, Cost, Image
 * and Serial DTOs in this namespace repeat. Supplier invoice figures, courier amounts, discount
 * fields and totals are independent decimals with no logic, so every total is stored rather than
 * derived. The dates use the fully qualified System.DateTime? form, which is the same type as
 * DateTime? in the other classes.
 */
using System;

namespace Backend.API.v1.dto.Stock
{
    public class St_Goods_Receiving_DTO : DTOBase
    {
        public long grvno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public System.DateTime? arrived_date { get; set; }
        public long? auditno { get; set; }
        public bool completed { get; set; }
        public decimal courier_amount_exc { get; set; }
        public decimal courier_amount_inc { get; set; }
        public decimal courier_amount_vat { get; set; }
        public string courier_waybillno { get; set; }
        public long? courierno { get; set; }
        public decimal discount_amount { get; set; }
        public decimal discount_percent { get; set; }
        public long? edit_userno { get; set; }
        public long? empno { get; set; }
        public string note { get; set; }
        /// <summary>
        /// orderno here is a nullable long and matches St_Order_DTO's key by name; Quote_DTO's
        /// orderno is a string, so values cannot be copied between the two without conversion.
        /// </summary>
        public long? orderno { get; set; }
        public decimal rounding { get; set; }
        public string supplier_docno { get; set; }
        public decimal supplier_invoice_total_inc { get; set; }
        public decimal supplier_invtotalinc_beforedisc { get; set; }
        public long? supplierno { get; set; }
        public decimal total_exc { get; set; }
        public decimal total_inc { get; set; }
        public decimal vat_amount { get; set; }
        public long? branchno { get; set; }
        public System.DateTime? supplier_invoice_date { get; set; }
        public long? supplier_invoice_currencyno { get; set; }
        public decimal supplier_invoice_currency_roe { get; set; }
        public long? receiving_warehouseno { get; set; }
        public decimal total_costs_exc { get; set; }
        public decimal total_supplier_due { get; set; }
        public long? projectno { get; set; }
        public string distribute_cost_method { get; set; }
        public bool is_labels_printed { get; set; }
        public System.DateTime? c_modified { get; set; }
        public System.DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
