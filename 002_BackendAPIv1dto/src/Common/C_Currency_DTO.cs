/*
 * Carries one currency's formatting settings (decimal places and separators), exchange rate values
 * and an active flag as plain properties.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Currency_DTO : DTOBase
    {
        public Int64 currencyno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public Int32 decimalplaces { get; set; }
        public String decimalseparator { get; set; }
        /// <summary>
        /// glaccno and homecurrencyno are non-nullable Int32 values, narrower than the Int64
        /// currencyno, and read 0 when unset.
        /// </summary>
        public Int32 glaccno { get; set; }
        public Int32 homecurrencyno { get; set; }
        public String symbol_ { get; set; }
        public String thousandseperator { get; set; }
        public String description { get; set; }
        public String iso_currency_code { get; set; }
        /// <summary>
        /// base_roe and base_roe_inverse are stored independently; this class does not derive one
        /// from the other, so they agree only when both are set to matching values.
        /// </summary>
        public Decimal base_roe { get; set; }
        public Decimal base_roe_inverse { get; set; }
        public Boolean is_active { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
