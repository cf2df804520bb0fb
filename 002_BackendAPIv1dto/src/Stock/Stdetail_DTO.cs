/*
 * Holds one stock detail row as plain settable properties over DTOBase, with no logic of its own,
 * so each value is whatever the caller assigns. References to other records are long? and stay
 * null until set, while amounts such as qty, debit and credit are non-nullable decimals that read
 * 0 on a fresh instance.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stdetail_DTO : DTOBase {
		public long detailno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		/// <summary>
		/// Nullable references from auditno through currencyno let an absent link be told apart
		/// from an id of 0.
		/// </summary>
		public long? auditno { get; set; }

		public long? branchno { get; set; }

		public decimal costprice { get; set; }

		public decimal credit { get; set; }

		public long? dbcrno { get; set; }

		public decimal debit { get; set; }

		public string description { get; set; }

		public long? docrefno { get; set; }

		public DateTime? editdate { get; set; }

		public bool exported { get; set; }

		public string module_ { get; set; }

		public string nota { get; set; }

		public decimal origsellingprice { get; set; }

		/// <summary>
		/// qty, debit, credit and the price fields are independent decimals; nothing here keeps
		/// them consistent with each other.
		/// </summary>
		public decimal qty { get; set; }

		public string reference { get; set; }

		public long? repno { get; set; }

		public int serverno { get; set; }

		public DateTime? stdate { get; set; }

		public long? stockno { get; set; }

		public string suppinvno { get; set; }

		public long? supplierno { get; set; }

		public long? unitno { get; set; }

		public decimal unitprice { get; set; }

		public long? usereditno { get; set; }

		public long? vatno { get; set; }

		public decimal vatamount { get; set; }

		public long? warehouseno { get; set; }

		public long? projectno { get; set; }

		public long? lotno { get; set; }

		public long? currencyno { get; set; }

		public decimal valuation_currency_roe { get; set; }

		public bool is_consignment { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
