// Stand-in for the ServiceStack v3 request/response abstractions (ServiceStack.ServiceHost), outside code not to be
// had here: what the host half of this stand-in hands to services, request filters and raw handlers.
using System.Collections.Specialized;
using System.IO;

namespace ServiceStack.ServiceHost
{
    public interface IHttpRequest
    {
        string HttpMethod { get; }

        /// <summary>The request path, e.g. /update/x.exe.</summary>
        string PathInfo { get; }

        string AbsoluteUri { get; }
        string ContentType { get; }
        NameValueCollection Headers { get; }
        NameValueCollection QueryString { get; }

        /// <summary>The request body as text; it can be read any number of times.</summary>
        string GetRawBody();

        /// <summary>The instance registered in the host's container, or null.</summary>
        T TryResolve<T>();
    }

    public interface IHttpResponse
    {
        int StatusCode { get; set; }
        string ContentType { get; set; }
        Stream OutputStream { get; }
        void AddHeader(string name, string value);
        void Write(string text);
        void Close();
        bool IsClosed { get; }
    }

    /// <summary>The request a service is running for.</summary>
    public interface IRequestContext
    {
        string AbsoluteUri { get; }
        string GetHeader(string name);
    }
}
