/*
 * Matches rows of a fixed set of lookup tables between the database given to BuildNameLookup and
 * the one given to BuildKeyLookup, using a trimmed, upper-cased name or name path. The name pass
 * maps each name to its key; the key pass maps each of its own keys to the key of the same-named
 * row, so it must run second. While loading, ShouldInsert skips rows that already have a match,
 * and ValueResolve rewrites foreign keys and a few special columns into matched keys. LevelsLB
 * entries build names from their parents' names, so parents must be listed, and therefore built,
 * before their children.
 */
using MessagePack;
using System;
using System.Collections.Generic;
using System.Linq;
using AppCore;

namespace ReplicationCore
{
	/// <summary>
	/// Tables outside MergeTables are always inserted; only their foreign keys that point at a
	/// merge table are rewritten.
	/// </summary>
	public class MergeLoadMediator : LoadMediator
	{
		/// <summary>
		/// Schema model queried in ValueResolve to learn whether a column is a foreign key and
		/// which table it points to.
		/// </summary>
		private DataSchema.ddSync _sync;
		/// <summary>
		/// Upper-cased table names from MergeTableObs, used for case-sensitive membership tests, so
		/// incoming table names must already be upper-case to match.
		/// </summary>
		private List<string> MergeTables;

		/// <summary>
		/// Lookups are built in this list's order, and a child's path is made from its parents'
		/// finished lookups, so order matters.
		/// </summary>
		private List<MergeTableLB> MergeTableObs;

		/// <summary>
		/// The second argument is put verbatim into a SELECT, so it may be an SQL expression such
		/// as a concatenation; the third names the key column.
		/// </summary>
		public MergeLoadMediator()
		{
			_sync = new DataSchema.ddSync();
			MergeTableObs = new List<MergeTableLB>();
			MergeTableObs.Add(new MergeTableLB("GLACCOUNT", "c_path", "accountno"));
			MergeTableObs.Add(new MergeTableLB("STMASTER", "stcode", "stockno"));
			MergeTableObs.Add(new MergeTableLB("STGROUPS", "display_text", "groupno"));
			MergeTableObs.Add(new MergeTableLB("c_currency", "description", "currencyno"));
			MergeTableObs.Add(new MergeTableLB("C_SECURITY_GROUP", "description", "SECGROUPNO"));
			MergeTableObs.Add(new MergeTableLB("employees", "firstname || lastname", "empno"));
			MergeTableObs.Add(new MergeTableLB("core_brisavex_entitytype", "name", "entityno"));

			MergeTableObs.Add(new MergeTableLB("C_ADDRESSTYPE", "DESCRIPTION", "ADDRESSTYPENO"));
			MergeTableObs.Add(new MergeTableLB("C_BANKS", "DESCRIPTION", "BANKNO"));
			MergeTableObs.Add(new MergeTableLB("C_BUSINESSFORM", "DESCRIPTION", "BUSINESSFORMNO"));
			MergeTableObs.Add(new MergeTableLB("C_DELIVERYMETHOD", "NAME", "DELIVERYMETHODNO"));
			MergeTableObs.Add(new MergeTableLB("C_FREIGHTMETHODS", "DESCRIPTION", "FREIGHTMETHODSNO"));
			MergeTableObs.Add(new MergeTableLB("C_HOLIDAY", "DESCRIPTION", "HOLIDAYNO"));
			MergeTableObs.Add(new MergeTableLB("C_PROJECTS", "DESCRIPTION", "PROJECTNO"));
			MergeTableObs.Add(new MergeTableLB("C_SCHED_RESOURCE", "NAME", "RESOURCENO"));
			MergeTableObs.Add(new MergeTableLB("C_SCHED_STATUS", "NAME", "STATUSNO"));
			MergeTableObs.Add(new MergeTableLB("C_SCHED_LABEL", "NAME", "LABELNO"));
			MergeTableObs.Add(new MergeTableLB("C_SECURITY_OBJECT", "NAME", "SECOBNO"));
			MergeTableObs.Add(new MergeTableLB("C_TAX_SYSTEM", "DESCRIPTION", "TAXSYSTEMNO"));
			MergeTableObs.Add(new MergeTableLB("STBINLOCATIONS", "DESCRIPTION", "GROUPNO"));

			MergeTableObs.Add(new MergeTableLB("STOCK_ATTRIBUTE", "NAME", "STOCK_ATTRIBUTE_NO"));
			MergeTableObs.Add(new MergeTableLB("STOCK_CONDITION", "DESCRIPTION", "STOCKCONDITIONNO"));
			MergeTableObs.Add(new MergeTableLB("STOCK_FEATURE", "NAME", "STOCKFEATURENO"));
			MergeTableObs.Add(new MergeTableLB("STOCK_STATUS", "NAME", "STOCKSTATUSNO"));
			MergeTableObs.Add(new MergeTableLB("STOCK_VOLUME_DISCOUNT", "NAME", "STOCK_VOLUME_DISCOUNTNO"));
			MergeTableObs.Add(new MergeTableLB("CORE_LINK_MAIN", "NAME", "LINKMAINNO"));
			MergeTableObs.Add(new MergeTableLB("CORE_LINK_ENTITYTYPE", "NAME", "ENTITYTYPENO"));
			MergeTableObs.Add(new MergeTableLB("CORE_BRISAVEX_ENTITYTYPE", "NAME", "ENTITYNO"));

			MergeTableObs.Add(new MergeTableLB("DBAREA", "DESCRIPTION", "AREANO"));
			MergeTableObs.Add(new MergeTableLB("DBCONTACTJOBDESC", "DESCRIPTION", "TYPENO"));
			MergeTableObs.Add(new MergeTableLB("DBCONTACTTYPE", "DESCRIPTION", "ID"));
			MergeTableObs.Add(new MergeTableLB("DBCONVABOUT", "DESCRIPTION", "ABOUTNO"));
			MergeTableObs.Add(new MergeTableLB("DBCONVTYPE", "DESCRIPTION", "TYPENO"));
			MergeTableObs.Add(new MergeTableLB("DBGROUPDIFFERENTIATION", "DESCRIPTION", "GROUPDIFNO"));
			MergeTableObs.Add(new MergeTableLB("DBGROUPS", "DESCRIPTION", "GROUPNO"));
			MergeTableObs.Add(new MergeTableLB("DBGROUPSIZE", "DESCRIPTION", "GROUPSIZENO"));
			MergeTableObs.Add(new MergeTableLB("DBINTERACTIONS", "DESCRIPTION", "INTERACTIONNO"));
			MergeTableObs.Add(new MergeTableLB("DBLEADRATING", "DESCRIPTION", "LEADRATINGNO"));
			MergeTableObs.Add(new MergeTableLB("DBLEADSOURCE", "DESCRIPTION", "LEADSOURCENO"));
			MergeTableObs.Add(new MergeTableLB("DBLEADSTATUS", "DESCRIPTION", "LEADSTATUSNO"));
			MergeTableObs.Add(new MergeTableLB("DBPAYMENTTERMS", "DESCRIPTION", "PAYMENTTERMSNO"));
			MergeTableObs.Add(new MergeTableLB("DBROUTE", "DESCRIPTION", "ID"));
			MergeTableObs.Add(new MergeTableLB("DBSALESPIPELINE", "DESCRIPTION", "PIPELINENO"));
			MergeTableObs.Add(new MergeTableLB("DBSATISFACTION", "DESCRIPTION", "SATISFACTIONNO"));
			MergeTableObs.Add(new MergeTableLB("DBSTATUS1", "DESCRIPTION", "STATUSNO"));
			MergeTableObs.Add(new MergeTableLB("DBSTATUS2", "DESCRIPTION", "STATUSNO"));
			MergeTableObs.Add(new MergeTableLB("DB_LOYALTYCARD_TYPE", "DESCRIPTION", "LOYALTYCARD_TYPENO"));
			MergeTableObs.Add(new MergeTableLB("DB_SERVICE_CONTRACT", "NAME", "SERVICE_CONTRACTNO"));

			MergeTableObs.Add(new MergeTableLB("EMP_ACCIDENTTYPES", "DESCRIPTION", "ACCIDENTTYPESNO"));
			MergeTableObs.Add(new MergeTableLB("EMP_EQUITYGROUP", "DESCRIPTION", "EQUITYGROUPNO"));
			MergeTableObs.Add(new MergeTableLB("EMP_TAXINCOMECODES", "DESCRIPTION", "TAXINCOMECODENO"));
			MergeTableObs.Add(new MergeTableLB("EMP_TRAININGCOURSE", "DESCRIPTION", "COURSENO"));
			MergeTableObs.Add(new MergeTableLB("EMP_TRAININGQUALIFICATION", "DESCRIPTION", "QUALIFICATIONNO"));

			MergeTableObs.Add(new MergeTableLB("JOBCARD_TASK_TYPE", "DESCRIPTION", "JOBCARD_TASK_TYPENO"));
			MergeTableObs.Add(new MergeTableLB("JOBSTATUS", "DESCRIPTION", "STATUSNO"));
			MergeTableObs.Add(new MergeTableLB("JOBTARIFS", "DESCRIPTION", "TARIFSNO"));
			MergeTableObs.Add(new MergeTableLB("JOBTYPES", "DESCRIPTION", "TYPENO"));

			MergeTableObs.Add(new MergeTableLB("QU_SALES_ORDER_STATUS", "DESCRIPTION", "SALESORDERSTATUSNO"));
			MergeTableObs.Add(new MergeTableLB("QU_SALES_ORDER_STATUS2", "DESCRIPTION", "STATUS2NO"));

			MergeTableObs.Add(new MergeTableLB("CRGROUPS", "DESCRIPTION", "CRGROUPNO"));
			MergeTableObs.Add(new MergeTableLB("CRSTATUS", "DESCRIPTION", "STATUSNO"));

			MergeTableObs.Add(new MergeTableLB("c_title", "title", "titleno"));
			MergeTableObs.Add(new MergeTableLB("c_jobfunction", "jobfunction", "jobfunctionno"));
			MergeTableObs.Add(new MergeTableLB("c_designation", "designation", "designationno"));
			MergeTableObs.Add(new MergeTableLB("c_businesstypes", "businesstype", "businesstypeno"));
			MergeTableObs.Add(new MergeTableLB("quoterequested", "requestdescription", "requestedno"));
			MergeTableObs.Add(new MergeTableLB("quotestatus", "statusdescription", "statusno"));
			MergeTableObs.Add(new MergeTableLB("quotetype", "typedescription", "typeno"));
			MergeTableObs.Add(new MergeTableLB("quotehowwon", "howdescription", "howno"));
			MergeTableObs.Add(new MergeTableLB("quoteadvert", "advertdescription", "advertno"));
			MergeTableObs.Add(new MergeTableLB("emp_taxincomecodes", "description || sarsincomecodeno", "taxincomecodeno"));
			MergeTableObs.Add(new MergeTableLB("emp_taxmethod", "taxmethod", "taxmethodno"));
			MergeTableObs.Add(new MergeTableLB("emp_pay_frequency", "frequency", "pay_frequencyno"));
			MergeTableObs.Add(new MergeTableLB("emp_paymethod", "paymethod", "paymethodno"));
			MergeTableObs.Add(new MergeTableLB("c_revenueoffice", "revenueoffice", "revenueofficeno"));
			MergeTableObs.Add(new MergeTableLB("emp_nature", "nature", "natureno"));
			MergeTableObs.Add(new MergeTableLB("c_maritalstatus", "maritalstatus", "maritalstatusno"));
			MergeTableObs.Add(new MergeTableLB("c_languages", "culturename", "languageno"));

			MergeTableObs.Add(new MergeTableLB("c_bankaccountype", "banktypedesc", "banktypeno"));
			MergeTableObs.Add(new MergeTableLB("c_creditcardname", "cardname", "creditcardno"));

			// The two-argument Add reads the parent key from a differently named column: here
			// C_VATTABLE's taxsystemno refers to C_TAX_SYSTEM.
			MergeTableObs.Add(
				new LevelsLB("C_VATTABLE", "DESCRIPTION", "VATNO").Add(GetMTO("C_TAX_SYSTEM"), "taxsystemno"));

			MergeTableObs.Add(new MergeTableLB("c_country", "countryname", "countryno"));
			// A one-argument Add expects a column named like the parent's key, here countryno.
			// Paths nest: a province 'Beta' in country 'Alpha' is named ALPHA/BETA, and a town
			// 'Gamma' in it becomes ALPHA/BETA/GAMMA.
			MergeTableObs.Add(new LevelsLB("c_province", "province", "provinceno").Add(GetMTO("c_country")));
			MergeTableObs.Add(new LevelsLB("c_town", "town", "townno").Add(GetMTO("c_province")));
			MergeTableObs.Add(new LevelsLB("c_suburb", "suburb", "suburbno").Add(GetMTO("c_town")));
			MergeTableObs.Add(new LevelsLB("c_bankbranches", "branchname", "bankbranchno").Add(GetMTO("c_banks")));

			MergeTableObs.Add(new LevelsLB("stock_unit_price", "unit_name", "priceno").Add(GetMTO("STMASTER")));

			// With the constant 1 as the lookup expression every row's own segment is 1, so a row
			// is identified by its parents alone, e.g. TYPENAME/STOCKCODE/1.
			MergeTableObs.Add(new LevelsLB("core_brisavex_publish", "1", "pubno").Add(GetMTO("core_brisavex_entitytype"))
				.Add(GetMTO("STMASTER"), "local_id"));

			MergeTableObs.Add(new LevelsLB("core_brisavex_subscribe", "1", "subno").Add(GetMTO("core_brisavex_entitytype"))
				.Add(GetMTO("STMASTER"), "local_id"));

			// Suppliers and customers match on their account codes. stock_supplier's supplier level
			// and the credit application's key parts in ValueResolve look these up.
			MergeTableObs.Add(new MergeTableLB("CRMASTER", "crcode", "creditorno"));
			MergeTableObs.Add(new MergeTableLB("DBMASTER", "dbcode", "custno"));
			MergeTableObs.Add(new LevelsLB("stock_supplier", "supplier_stcode", "stsupplierno").Add(GetMTO("STMASTER"))
				.Add(GetMTO("CRMASTER"), "supplierno"));

			MergeTables = new List<string>();
			foreach (MergeTableLB lb in MergeTableObs)
			{
				MergeTables.Add(lb.Table);
			}
		}

		/// <summary>
		/// Upper-cases the argument and returns the first entry with that table name, or null; when
		/// a name is listed twice, only the earlier entry is returned. The constructor can only
		/// reference entries already added.
		/// </summary>
		private MergeTableLB GetMTO(string tblname)
		{
			tblname = tblname.ToUpper();
			foreach (MergeTableLB lb in MergeTableObs)
				if (lb.Table == tblname)
					return lb;
			return null;
		}

		/// <summary>
		/// Runs each entry's name pass in list order, so parents' names exist before children build
		/// paths from them.
		/// </summary>
		public void BuildNameLookup(BasicDBData bdx)
		{
			foreach (MergeTableLB lb in MergeTableObs)
			{
				Console.WriteLine("Build Name Lookup " + lb.Table);
				lb.BuildNameLookup(bdx);
			}
		}

		/// <summary>
		/// Must follow BuildNameLookup, since each entry maps this database's keys only onto names
		/// already collected; list order lets children translate parent keys through the parents'
		/// finished KeyLookup.
		/// </summary>
		public void BuildKeyLookup(BasicDBData bdx)
		{
			foreach (MergeTableLB lb in MergeTableObs)
			{
				Console.WriteLine("Build Key Lookup " + lb.Table);
				lb.BuildKeyLookup(bdx);
			}
		}

		/// <summary>
		/// Returns false only for a row of a merge table whose key already has a name match; every
		/// other row is inserted.
		/// </summary>
		public override bool ShouldInsert(TableSource Source, ReplicationLoader.RLRow item)
		{
			if (!MergeTables.Contains(Source.Name)) return true;
			return GetMTO(Source.Name).ShouldInsert(Source, item);
		}

		/// <summary>
		/// Returns the value to store for one column of an incoming row. Null stays null; two
		/// special cases are tried first, then any foreign key into a merge table is translated,
		/// and whatever finds no match is returned as given.
		/// </summary>
		public override object ValueResolve(TableSource Source, ReplicationLoader.RLRow item, object val, string colname)
		{
			if (val == null) return val;

			if (Source.Name == "DBCRAPPLICATION")
			{
				if (colname == "server_pk" || colname=="server_idno")
				{
					// The customer key is mapped to its matched DBMASTER key, which
					// LongIDHelper.Parse splits: server_pk gets its table key part, server_idno
					// its server number. An unmatched customer falls through.
					long customerno = Convert.ToInt64(item.rowarray[Source.ValueIndex("custno")]);
					long serverno_idno;
					if (GetMTO("DBMASTER").KeyLookup.TryGetValue(customerno, out serverno_idno))
					{
						AppCore.LongIDHelper.IDParts parts = AppCore.LongIDHelper.Parse(serverno_idno);
						if (colname == "server_pk") return parts.tablepk;
						return parts.serverno;
					}
				}
			}

			// local_id points into a table chosen by the row's entity type, so a schema foreign
			// key can't resolve it.
			if (Source.Name == "CORE_BRISAVEX_PUBLISH" || Source.Name == "CORE_BRISAVEX_SUBSCRIBE")
			{
				if (colname == "local_id")
				{
					MergeTableLB MTO = GetMTO("core_brisavex_entitytype");
					long entityno = Convert.ToInt64(item.rowarray[Source.ValueIndex("entityno")]);
					// A remote entity type with no local match gets no name, so the value is left
					// to the generic handling below.
					string LocalEntityName = MTO.KeyLookup.TryGetValue(entityno, out long entitytypeno) ? (string) MTO.ReverseNameLookup(entitytypeno) : "";
					// Keys must be trimmed and upper-case, since ReverseNameLookup returns
					// NameLookup keys in that form. Only this entity type is translated, into
					// STMASTER keys; other names fall through.
					Dictionary<string, string> d1 = new Dictionary<string, string>(new KeyValuePair<string, string>[] 
					{
						new KeyValuePair<string,string>("BRISAVEX.PRICELIST.ITEM","STMASTER")
					});
					if (d1.TryGetValue(LocalEntityName, out string ltablename))
					{
						MergeTableLB ltablenameMTO = GetMTO(ltablename);
						long remote_local_id = Convert.ToInt64(item.rowarray[Source.ValueIndex(colname)]);
						long local_id;
						if (ltablenameMTO.KeyLookup.TryGetValue(remote_local_id, out local_id))
						{
							return local_id;
						}					
					}
				}
			}

			// Generic case: the schema decides whether the column refers to a merge table.
			DataSchema.ddColumn col = _sync.GetTableByName(Source.Name).getColByName(colname);
			
			if (col.isForeignKey && MergeTables.Contains(col.ForeignKeyTableString))
			{
				MergeTableLB MTO = GetMTO(col.ForeignKeyTableString);
				// Reads the column from the row again rather than using val. Example: a c_town row
				// with provinceno 7, where C_PROVINCE's KeyLookup maps 7 to 3, is stored with 3 if
				// the schema marks provinceno as a foreign key to C_PROVINCE.
				long value = Convert.ToInt64(item.rowarray[Source.ValueIndex(colname)]);
				long newvalue_keyvalue;
				if (MTO.KeyLookup.TryGetValue(value, out newvalue_keyvalue))
					return newvalue_keyvalue;
			}
			return val;
		}

	}

	/// <summary>
	/// One merge table: how to name its rows, and the two maps built from those names.
	/// </summary>
	public class MergeTableLB
	{
		public string Table;
		/// <summary>
		/// SQL expression giving a row's name, lower-cased in the constructor.
		/// </summary>
		public string LookupKey;
		/// <summary>
		/// Key column name, lower-cased like the lk key read back from each result row.
		/// </summary>
		public string PrimaryKey;
		/// <summary>
		/// Normalized name or path to key in the database given to BuildNameLookup; when names
		/// repeat, the last row read wins.
		/// </summary>
		public Dictionary<string, long> NameLookup;
		/// <summary>
		/// Key in the database given to BuildKeyLookup to the key of the same-named row in
		/// NameLookup; keys without a match are absent.
		/// </summary>
		public Dictionary<long, long> KeyLookup;

		public MergeTableLB(string tbl, string lk, string pk)
		{
			this.Table = tbl.ToUpper();
			LookupKey = lk.ToLower();
			PrimaryKey = pk.ToLower();
			NameLookup = new Dictionary<string, long>();
			KeyLookup = new Dictionary<long, long>();
		}

		/// <summary>
		/// Linear search for the first name whose key equals v. v must be a boxed long, because
		/// long.Equals returns false for a boxed int of the same number. Returns null when no name
		/// maps to the key, as when a later row took that name over.
		/// </summary>
		public object ReverseNameLookup(object v)
		{
			foreach (KeyValuePair<string, long> kvp in NameLookup)
			{
				if (kvp.Value.Equals(v)) return kvp.Key;
			}
			return null;
		}

		public virtual void BuildNameLookup(BasicDBData bdx)
		{
			string LK = LookupKey;
			string PK = PrimaryKey;
			// The parentheses make an expression such as firstname || lastname be aliased as a
			// whole.
			string SQL = "SELECT (" + LK + ") as LK," + PK + " FROM " + Table;
			foreach (Dictionary<string, object> vals in bdx.getSQLvalues(SQL))
			{
				// A row without a name can't be matched by name.
				if (vals["lk"] == null) continue;
				long unique_id = Convert.ToInt64(vals[PK]);
				// The cast requires the lookup expression to yield text.
				string name = (string)vals["lk"];
				// Trimmed and upper-cased, so ' Cash ' on one side and 'CASH' on the other match.
				name = name.Trim().ToUpper();
				NameLookup[name] = unique_id;
			}
		}

		/// <summary>
		/// Reads this database with the same query. Example: STGROUPS 'tools' with key 12 here and
		/// 'Tools ' with key 4 in the name pass gives KeyLookup[12] = 4.
		/// </summary>
		public virtual void BuildKeyLookup(BasicDBData bdx)
		{
			string LK = LookupKey;
			string PK = PrimaryKey;
			string SQL = "SELECT (" + LK + ") as LK," + PK + " FROM " + Table;
			foreach (Dictionary<string, object> vals in bdx.getSQLvalues(SQL))
			{
				if (vals["lk"] == null) continue;
				long unique_key = Convert.ToInt64(vals[PK]);
				string name = (string)vals["lk"];
				name = name.Trim().ToUpper();
				if (NameLookup.ContainsKey(name))
					KeyLookup[unique_key] = NameLookup[name];
			}
		}

		/// <summary>
		/// A row whose key has a match is not inserted, because BuildNameLookup already found a row
		/// with its name.
		/// </summary>
		public bool ShouldInsert(TableSource Source, ReplicationLoader.RLRow item)
		{
			long pk = Convert.ToInt64(item.rowarray[Source.ValueIndex(PrimaryKey)]);
			if (KeyLookup.ContainsKey(pk)) return false;
			return true;
		}

	}

	/// <summary>
	/// Merge table whose rows are named by a path: each parent level's name, then the row's own
	/// name, joined by '/' and upper-cased.
	/// </summary>
	public class LevelsLB : MergeTableLB
	{

		/// <summary>
		/// Parent tables in path order; each entry's PrimaryKey names the column of this table that
		/// holds the parent key.
		/// </summary>
		private List<MergeTableLB> Levels;

		public LevelsLB(string tbl, string lk, string pk) : base(tbl, lk, pk)
		{
			Levels = new List<MergeTableLB>();
		}

		/// <summary>
		/// The parent's own key column name must also exist in this table. Returns this so calls
		/// can be chained.
		/// </summary>
		public LevelsLB Add(MergeTableLB lb)
		{
			Levels.Add(lb);
			return this;
		}

		/// <summary>
		/// Wraps the parent so its key is read from foreignkeyname here. The wrapper shares the
		/// parent's two dictionaries rather than copying them, so it sees whatever the parent's
		/// builds add later; it is not in MergeTableObs and is never built itself.
		/// </summary>
		public LevelsLB Add(MergeTableLB lb, string foreignkeyname)
		{
			MergeTableLB nlb = new MergeTableLB(lb.Table, lb.LookupKey, foreignkeyname);
			nlb.NameLookup= lb.NameLookup;
			nlb.KeyLookup = lb.KeyLookup;
			Levels.Add(nlb);
			return this;
		}


		/// <summary>
		/// Parents' names come from their NameLookup through ReverseNameLookup, so every parent's
		/// name pass must already have run.
		/// </summary>
		public override void BuildNameLookup(BasicDBData bdx)
		{
			List<string> jsqlcols = new List<string>();
			foreach (MergeTableLB lb in Levels)
				jsqlcols.Add(lb.PrimaryKey ?? "");
			string jsqlcols_ = string.Join(",", jsqlcols);

			string LK = LookupKey;
			string PK = PrimaryKey;
			string SQL = "SELECT " + LK + " as lk," + PK + "," + jsqlcols_ + " FROM " + Table;
			foreach (Dictionary<string, object> vals in bdx.getSQLvalues(SQL))
			{
				long unique_id = Convert.ToInt64(vals[PK]);
				// Unlike the base class, a null name isn't skipped: Convert.ToString gives an
				// empty string, so the path ends in '/'.
				string name = Convert.ToString(vals["lk"]);
				List<string> parts = new List<string>();
				foreach (MergeTableLB lb in Levels)
				{
					if (vals[lb.PrimaryKey] == null)
					{
						// A missing parent key gives a literal null segment, which the key pass
						// produces the same way, so rows without a parent can still match.
						parts.Add("null");
					}
					else
					{
						long level_pk = Convert.ToInt64(vals[lb.PrimaryKey]);
						// A parent whose name another row took over in the lookup has no reverse
						// entry; its key stands in, so the path matches no remote row.
						string level_value = (string)lb.ReverseNameLookup(level_pk) ?? string.Format("NONAME({0})", level_pk);
						parts.Add(level_value.Trim());
					}
				}
				parts.Add(name.Trim());
				// Example: parents 'Alpha' and 'Beta' with name ' Gamma ' give ALPHA/BETA/GAMMA. A
				// parent's own name may already be a path, so depths add up.
				string path = string.Join("/", parts);
				path = path.ToUpper();
				NameLookup[path] = unique_id;
			}
		}

		/// <summary>
		/// Rebuilds each row's path in the name pass's terms: parent keys are mapped through the
		/// parent's KeyLookup, then named from the parent's NameLookup, so a row can only match
		/// once its parents have matched.
		/// </summary>
		public override void BuildKeyLookup(BasicDBData bdx)
		{
			List<string> jsqlcols = new List<string>();
			foreach (MergeTableLB lb in Levels)
				jsqlcols.Add(lb.PrimaryKey ?? "");
			string jsqlcols_ = string.Join(",", jsqlcols);

			string LK = LookupKey;
			string PK = PrimaryKey;
			string SQL = "SELECT " + LK + " as lk," + PK + "," + jsqlcols_ + " FROM " + Table;
			foreach (Dictionary<string, object> vals in bdx.getSQLvalues(SQL))
			{
				long unique_id = Convert.ToInt64(vals[PK]);
				string name = Convert.ToString(vals["lk"]);
				List<string> parts = new List<string>();
				foreach (MergeTableLB lb in Levels)
				{
					if (vals[lb.PrimaryKey] == null)
					{
						parts.Add("null");
					}
					else
					{
						long level_pk = Convert.ToInt64(vals[lb.PrimaryKey]);
						if (lb.KeyLookup.TryGetValue(level_pk, out long newlevel_pk))
						{
							string level_value = ((string)lb.ReverseNameLookup(newlevel_pk)).ToString();
							parts.Add(level_value.Trim());
						}
						else
						{
							// An unmatched parent yields NOTFOUND(key), so the path matches only
							// if a stored name reads exactly the same.
							parts.Add(string.Format("NOTFOUND({0})",level_pk));
						}
					}
				}
				parts.Add(name.Trim());
				string path = string.Join("/", parts);
				path = path.ToUpper();
				// Matched rows map their key to the name-side key; the rest stay absent, and
				// ShouldInsert lets them through.
				if(NameLookup.ContainsKey(path))
					KeyLookup[unique_id] = NameLookup[path];
			}
		}

	}


}
