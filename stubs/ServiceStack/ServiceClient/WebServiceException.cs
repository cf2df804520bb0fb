// Stand-in for ServiceStack v3 WebServiceException (ServiceStack.ServiceClient.Web), outside code not to be had here:
// thrown by JsvServiceClient when the server answers with an HTTP error status.
using System;

namespace ServiceStack.ServiceClient.Web
{
    public class WebServiceException : Exception
    {
        public WebServiceException(string message, Exception innerException) : base(message, innerException) { }

        public int StatusCode { get; set; }
    }
}
