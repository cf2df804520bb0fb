// Stand-in for ServiceStack v3 ResponseStatus / IHasResponseStatus (ServiceStack.ServiceInterface.ServiceModel),
// outside code not to be had here. Error bodies carry it as {ResponseStatus:{ErrorCode:..,Message:..,StackTrace:..}}.
namespace ServiceStack.ServiceInterface.ServiceModel
{
    public class ResponseStatus
    {
        public string ErrorCode { get; set; }
        public string Message { get; set; }
        public string StackTrace { get; set; }
    }

    public interface IHasResponseStatus
    {
        ResponseStatus ResponseStatus { get; set; }
    }
}
