// Stand-in for ServiceStack v3 HttpResult (ServiceStack.Common.Web), outside code not to be had here: a service result
// that sets the HTTP status. HttpResult(status, text) sends the text as a text/plain body (not only as the reason
// phrase, which cannot hold line breaks), so the client's WebServiceException.Message shows it.
using System.IO;
using System.Net;

namespace ServiceStack.Common.Web
{
    public class HttpResult
    {
        public HttpResult(HttpStatusCode statusCode, string statusDescription)
        {
            StatusCode = statusCode;
            StatusDescription = statusDescription;
        }

        /// <summary>The response object is serialized like any other result, with this status.</summary>
        public HttpResult(object response, HttpStatusCode statusCode)
        {
            Response = response;
            StatusCode = statusCode;
        }

        /// <summary>Sends the file's bytes.</summary>
        public HttpResult(FileInfo fileResponse, bool asAttachment)
        {
            FileInfo = fileResponse;
            AsAttachment = asAttachment;
            StatusCode = HttpStatusCode.OK;
        }

        public HttpStatusCode StatusCode { get; set; }
        public string StatusDescription { get; set; }
        public object Response { get; set; }
        public FileInfo FileInfo { get; private set; }
        public bool AsAttachment { get; private set; }
    }
}
