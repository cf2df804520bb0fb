namespace Backend.API.v1.dto.Stock {
	/// <summary>
	/// Bill of material producing quantity of stockno in unitno; components point back through
	/// bomno.
	/// </summary>
	public class St_Bill_Of_Material_DTO : DTOBase {
		public long bomno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? stockno { get; set; }
		public long? unitno { get; set; }
		public decimal quantity { get; set; }
		/// <summary>
		/// When splitting components, that the finished product uses can the bom's components using their own cost, or will there need to be a custom cost included.
		/// </summary>
		public bool breakup_use_comp_costprice { get; set; }
		/// <summary>
		/// Nullable; null leaves the receiving warehouse to the run.
		/// </summary>
		public long? receiving_warehouseno { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
