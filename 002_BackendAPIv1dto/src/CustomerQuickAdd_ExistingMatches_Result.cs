/*
 * Describes one existing customer by its long customerno plus name, dbcode, cellphone number and
 * email.
 */
namespace Backend.API.v1.dto;

public class CustomerQuickAdd_ExistingMatches_Result
{
    public long customerno { get; set; }
    public string name { get; set; }
    public string dbcode { get; set; }
    public string cellphone_number { get; set; }
    public string email { get; set; }

}
