/*
 * Holds one payment record with per-tender amounts plus tendered and change figures, as plain
 * auto-properties on a DTOBase subclass. No member sums or checks the amounts.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Dbpayment_DTO : DTOBase
    {
        public long paymentno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// Nothing here checks that amttendered minus changegiven matches the tender amounts. With
        /// amttendered at 100 and changegiven at 20, the caller must set tenders totalling 80
        /// itself.
        /// </summary>
        public decimal amttendered { get; set; }
        public System.Nullable<long> auditno { get; set; }
        public string bankbranchno { get; set; }
        public System.Nullable<long> branchno { get; set; }
        public decimal cashamount { get; set; }
        public System.Nullable<System.DateTime> cashupdate { get; set; }
        public System.Nullable<long> cashupno { get; set; }
        public bool cashupprinted { get; set; }
        public decimal changegiven { get; set; }
        public decimal chequeamount { get; set; }
        public string chequeno { get; set; }
        public decimal creditcardamount { get; set; }
        public System.Nullable<long> custno { get; set; }
        public decimal debitcardamount { get; set; }
        public decimal directbankamount { get; set; }
        public string directbankref { get; set; }
        public System.Nullable<System.DateTime> editdate { get; set; }
        /// <summary>
        /// isdirectbank is a separate bool from directbankamount, and this class does not set it
        /// when the amount is nonzero.
        /// </summary>
        public bool isdirectbank { get; set; }
        public decimal loyaltyamount { get; set; }
        public decimal onaccountamt { get; set; }
        public decimal otheramount { get; set; }
        public string reference { get; set; }
        public int serverno { get; set; }
        public System.Nullable<long> tillno { get; set; }
        public System.Nullable<System.DateTime> transactiondate { get; set; }
        public System.Nullable<long> usereditno { get; set; }
        public decimal voucheramount { get; set; }
        /// <summary>
        /// invoiceno, salesorderno, projectno and jobcardno are all nullable, and nothing here
        /// requires exactly one of them, so any mix may be set.
        /// </summary>
        public System.Nullable<long> invoiceno { get; set; }
        public System.Nullable<long> salesorderno { get; set; }
        public System.Nullable<long> projectno { get; set; }
        public string description { get; set; }
        public System.Nullable<long> directbank_bankglaccno { get; set; }
        public decimal settlement_discount_amt { get; set; }
        public System.Nullable<long> jobcardno { get; set; }
        public System.Nullable<long> currencyno { get; set; }
        /// <summary>
        /// currency_roe_default is a non-nullable decimal, so it reads 0 on a new instance even
        /// when currencyno is set.
        /// </summary>
        public decimal currency_roe_default { get; set; }
        public decimal amount_3rdparty_finance { get; set; }
        public decimal amount_3rdparty_finance_fee { get; set; }
        public System.Nullable<long> finance_3rdpartyno { get; set; }
        /// <summary>
        /// unique_id is a free string, and this class neither generates it nor checks that it is
        /// unique.
        /// </summary>
        public string unique_id { get; set; }
        public decimal amount_cancellation_fee { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
