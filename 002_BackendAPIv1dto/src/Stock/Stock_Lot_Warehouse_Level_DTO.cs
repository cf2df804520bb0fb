/*
 * Keeps quantities for one combination of stockno, unitno, lotno and warehouseno;
 * quantity_on_hand, quantity_reserved and quantity_available are stored independently and start at
 * 0, so setting one leaves the others as they were.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Lot_Warehouse_Level_DTO : DTOBase {
		public long lotwarehouselevelno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? stockno { get; set; }

		public long? unitno { get; set; }

		public long? lotno { get; set; }

		public long? warehouseno { get; set; }

		public decimal quantity_on_hand { get; set; }

		public decimal quantity_reserved { get; set; }

		public decimal quantity_available { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
