/*
 * Holds the fields for adding a customer in one step: names, codes, phone and email details, and
 * two consent flags.
 */
namespace Backend.API.v1.dto;
public class CustomerQuickAdd
{
    public string name { get; set; }
    public string initial { get; set; }
    public string dbcode { get; set; }
    public string id_number { get; set; }
    public string vatregno { get; set; }

    public string phone_number { get; set; }

    public string contact_name { get; set; }
    public string cellphone_number { get; set; }
    public string email { get; set; }

    /// <summary>
    /// A new instance starts with both consents false unless they are set explicitly.
    /// </summary>
    public bool consent_allow_email { get; set; } = false;
    public bool consent_allow_callsms { get; set; } = false;
}
