/*
 * Holds one loyalty-card type definition, with earn settings, a watermark image and welcome email
 * texts, as plain auto-properties on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Db_Loyaltycard_Type_DTO : DTOBase
    {
        public long loyaltycard_typeno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string cardname { get; set; }
        public string description { get; set; }
        public decimal earn_percentage { get; set; }
        public decimal earn_min_amount { get; set; }
        /// <summary>
        /// points_redeemable_level and threshold_invoicecount are ints, while the earn and points
        /// rates are decimals, and none of them is range-checked here.
        /// </summary>
        public int points_redeemable_level { get; set; }
        public decimal points_per_rand { get; set; }
        /// <summary>
        /// front_image_watermark is a raw byte array that stays null until a caller sets it.
        /// </summary>
        public byte[] front_image_watermark { get; set; }
        public System.Nullable<long> custom_layoutno { get; set; }
        public int threshold_invoicecount { get; set; }
        public string welcome_email_subject { get; set; }
        public string welcome_email_body_html { get; set; }
        public string welcome_email_body_text { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
