using System;

namespace Backend.API.v1.dto.GL
{
    /// <summary>
    /// Holds one VAT reconciliation for a date range as a flat set of decimal amounts, plus edit
    /// and audit references. None of the amounts is derived from another here, so any totals are
    /// left to the caller.
    /// </summary>
    public class Gl_Vatrekon_DTO : DTOBase
    {
        public long vatrekonno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// Every decimal amount is non-nullable and reads 0m until set, so a reconciliation with
        /// only some figures filled still reads zeros for the rest.
        /// </summary>
        public decimal addpenalty { get; set; }
        public DateTime? editdate { get; set; }
        /// <summary>
        /// fromdate and todate are each nullable, and no order is enforced between them.
        /// </summary>
        public DateTime? fromdate { get; set; }
        public decimal inputother { get; set; }
        public decimal interest { get; set; }
        public decimal lesscredit { get; set; }
        public decimal outputother { get; set; }
        public DateTime? todate { get; set; }
        public int useredit { get; set; }
        /// <summary>
        /// The standard rate figures come in pairs, stdraterc with stdratevat and stdratecaprc with
        /// stdratecapvat. They are held as separate fields with no link enforced between them.
        /// </summary>
        public decimal stdraterc { get; set; }
        public decimal stdratevat { get; set; }
        public decimal stdratecaprc { get; set; }
        public decimal stdratecapvat { get; set; }
        public decimal outputadj { get; set; }
        public decimal outputadjvat { get; set; }
        /// <summary>
        /// outputexceeding and outputnotexceeding are separate decimals that this class never sums.
        /// </summary>
        public decimal outputexceeding { get; set; }
        public decimal outputnotexceeding { get; set; }
        public decimal baddebt { get; set; }
        public decimal inputgoods { get; set; }
        public decimal inputadj { get; set; }
        public decimal inputcap { get; set; }
        /// <summary>
        /// zerorate, zerorateexportedgoods and exempt are independent amounts.
        /// </summary>
        public decimal zerorate { get; set; }
        public decimal zerorateexportedgoods { get; set; }
        public decimal exempt { get; set; }
        public decimal credit { get; set; }
        public decimal penalty { get; set; }
        /// <summary>
        /// lastauditno is long?, and last_createdate is a nullable DateTime.
        /// </summary>
        public long? lastauditno { get; set; }
        public DateTime? last_createdate { get; set; }
        /// <summary>
        /// branchno is long? here, while useredit above is a non-nullable int.
        /// </summary>
        public long? branchno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
