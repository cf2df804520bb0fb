/*
 * Holds one measure row with raw_qty and rounded_qty as separate decimals, so the unrounded value
 * survives beside the rounded one; nothing derives either from the other, and quotedetailno
 * matches Quotedetail_DTO's key by name.
 */
using System;

namespace Backend.API.v1.dto.Quote
{
    public class Quote_Detail_Measure_DTO : DTOBase
    {
        public long quotedetailmeasureno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? quotedetailno { get; set; }
        public long? measureconversionno { get; set; }
        public decimal raw_qty { get; set; }
        public decimal rounded_qty { get; set; }
        public string dimension_store { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
