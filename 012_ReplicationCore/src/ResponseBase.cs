/*
 * A success flag with an error message, and a subclass whose OK returns a successful instance
 * typed as object.
 */
namespace ReplicationCore
{
    public class ResponseBase
    {
        public bool Success { get; set; }
        public string ErrorMsg { get; set; }
    }

    public class GenericResponse : ResponseBase
    {
        public static object OK()
        {
            return new GenericResponse() { Success = true };
        }
    }
}
