/*
 * A plain data holder whose only value is a token string.
 */
namespace ReplicationCore
{
  public class AuthenticationResponse
  {
    public string Token { get; set; }
  }
}
