/*
 * Holds one cost row whose nullable grvno matches St_Goods_Receiving_DTO's key by name, with
 * amounts both with and without tax and a foreign-currency amount. Nothing here converts between
 * currency_amount_exc and amount_exc using currency_rate_of_exchange, so whoever sets one must set
 * the others to match.
 */
using System;

namespace Backend.API.v1.dto.Stock
{
    public class St_Goods_Receiving_Cost_DTO : DTOBase
    {
        public long grvcostno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? grvno { get; set; }
        public long? supplierno { get; set; }
        public decimal amount_inc { get; set; }
        public decimal amount_exc { get; set; }
        public long? vatno { get; set; }
        public decimal vat_amount { get; set; }
        public string reference { get; set; }
        public string description { get; set; }
        public long? currencyno { get; set; }
        public decimal currency_rate_of_exchange { get; set; }
        public decimal currency_amount_exc { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
