/*
 * Pairs a login request (database ID, username, password) with a response holding an API token and
 * user number.
 */
namespace Backend.API.v1.dto;

public class LoginRequest
{
    public string DatabaseID { get; set; }

    public string Username { get; set; }
    public string Password { get; set; }



}

public class LoginResponse
{
    public string APIToken { get; set; }
    public string DatabaseID { get; set; }
    public long UserLoggedInNo { get; set; }
}
