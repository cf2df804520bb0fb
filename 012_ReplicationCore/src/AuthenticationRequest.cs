/*
 * A plain data holder pairing a server identifier with an API key.
 */
namespace ReplicationCore
{ 
 public class AuthenticationRequest
  {
   public string SERVERUID {get;set;}
   public string APIKEY {get;set;}
  }
}
