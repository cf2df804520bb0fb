/*
 * Holds the figures of one till cashup as settable properties on a DTOBase subclass, with no logic
 * of its own. Per-tender amounts and a total sit beside two parallel denomination blocks, cash_*
 * and float_*, where each denomination pairs a quantity with an amount and each block ends in a
 * *_total_counted figure. Every decimal defaults to 0 when unset, so a missing figure and a
 * counted zero look the same. The link fields cashup_no, tillno and branchno are nullable instead.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Cashup_Till_DTO : DTOBase
    {
        /// <summary>
        /// Int64 key of the record; Inv_Cashup_Till_Count_DTO and Inv_Cashup_Till_Link_DTO each
        /// have a nullable Int64 property with this same name.
        /// </summary>
        public Int64 cashuptillno { get; set; }
        /// <summary>
        /// server_idno is Int32 while server_pk is Int64, so copying an Int64 into server_idno
        /// needs an explicit cast, and values above 2,147,483,647 do not fit.
        /// </summary>
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public Nullable<Int64> cashup_no { get; set; }
        public Nullable<Int64> tillno { get; set; }
        public Nullable<Int64> branchno { get; set; }
        public decimal amount_cash { get; set; }
        public decimal amount_cheque { get; set; }
        public decimal amount_creditcard { get; set; }
        public decimal amount_debitcard { get; set; }
        public decimal amount_directbank { get; set; }
        public decimal amount_voucher { get; set; }
        public decimal amount_other { get; set; }
        public decimal amount_payout { get; set; }
        public decimal total { get; set; }
        public Nullable<DateTime> edit_datetime { get; set; }
        public Nullable<Int64> edit_userno { get; set; }
        /// <summary>
        /// Quantity and amount for each denomination are separate decimals; this class derives
        /// neither from the other, and it does not derive cash_total_counted from the amounts.
        /// </summary>
        public decimal cash_200_qty { get; set; }
        public decimal cash_200_amt { get; set; }
        public decimal cash_100_qty { get; set; }
        public decimal cash_100_amt { get; set; }
        public decimal cash_50_qty { get; set; }
        public decimal cash_50_amt { get; set; }
        public decimal cash_20_qty { get; set; }
        public decimal cash_20_amt { get; set; }
        public decimal cash_10_qty { get; set; }
        public decimal cash_10_amt { get; set; }
        public decimal cash_5_qty { get; set; }
        public decimal cash_5_amt { get; set; }
        public decimal cash_2_qty { get; set; }
        public decimal cash_2_amt { get; set; }
        public decimal cash_1_qty { get; set; }
        public decimal cash_1_amt { get; set; }
        public decimal cash_c50_qty { get; set; }
        public decimal cash_c50_amt { get; set; }
        public decimal cash_c20_qty { get; set; }
        public decimal cash_c20_amt { get; set; }
        public decimal cash_c10_qty { get; set; }
        public decimal cash_c10_amt { get; set; }
        public decimal cash_total_counted { get; set; }
        public decimal float_start { get; set; }
        public decimal float_end { get; set; }
        public decimal float_200_qty { get; set; }
        public decimal float_200_amt { get; set; }
        public decimal float_100_qty { get; set; }
        public decimal float_100_amt { get; set; }
        public decimal float_50_qty { get; set; }
        public decimal float_50_amt { get; set; }
        public decimal float_20_qty { get; set; }
        public decimal float_20_amt { get; set; }
        public decimal float_10_qty { get; set; }
        public decimal float_10_amt { get; set; }
        public decimal float_5_qty { get; set; }
        public decimal float_5_amt { get; set; }
        public decimal float_2_qty { get; set; }
        public decimal float_2_amt { get; set; }
        public decimal float_1_qty { get; set; }
        public decimal float_1_amt { get; set; }
        public decimal float_c50_qty { get; set; }
        public decimal float_c50_amt { get; set; }
        public decimal float_c20_qty { get; set; }
        public decimal float_c20_amt { get; set; }
        public decimal float_c10_qty { get; set; }
        public decimal float_c10_amt { get; set; }
        public decimal float_total_counted { get; set; }
        /// <summary>
        /// c_modified, c_created and c_version are nullable, so an unset value is null rather than
        /// DateTime.MinValue or 0.
        /// </summary>
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
