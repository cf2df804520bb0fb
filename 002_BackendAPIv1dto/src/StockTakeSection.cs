/*
 * Describes a stock take section deriving from DTOBase, a request checking a barcode within a
 * section, and a request setting counted on one section detail; both responses also carry
 * sectioncountedsumtotal.
 */
namespace Backend.API.v1.dto;
public class StockTakeSection : DTOBase
{

    public long sectionno { get; set; }
    public string description { get; set; }
    public string takedescription { get; set; }
    public string warehousename { get; set; }

    /// <summary>
    /// A decimal, so fractional totals such as 12.5 are kept exactly; it defaults to 0.
    /// </summary>
    public decimal sectioncountedsumtotal { get; set; }
}

public class StockTakeSectionCheckOneRequest
{
    public long sectionno { get; set; }
    public string barcode { get; set; }
}

public class StockTakeSectionCheckOneResponse
{

    public long sectiondetailno { get; set; }
    public decimal counted { get; set; }

    public string description { get; set; }
    public string barcode { get; set; }
    public string itemcode { get; set; }

    public decimal sectioncountedsumtotal { get; set; }
}

public class StockTakeSectionCountOneRequest
{
    public long sectiondetailno { get; set; }
    public decimal counted { get; set; }
    /// <summary>
    /// Sent together with counted; nothing in this class compares them or derives one from the
    /// other.
    /// </summary>
    public decimal previous_count { get; set; }
}

public class StockTakeSectionCountOneResponse
{
    public long sectiondetailno { get; set; }
    public decimal counted { get; set; }

    public decimal sectioncountedsumtotal { get; set; }

}
