// Stand-in for the ServiceStack v3 JSV service client (ServiceStack.ServiceClient.Web.JsvServiceClient), outside code
// not to be had here. It speaks JSV over HTTP and hands serialization on to ServiceStack.Text (TypeSerializer).
//
// Wire format, shared with the host half of this stand-in:
// - A call goes to baseUrl + relative url (an absolute http(s) url is used as is) with the HTTP verb of the method.
// - Header Accept: application/jsv. Post/Put send the request object as a JSV body (Content-Type: application/jsv);
//   a Nothing request, Get and Delete send no body.
// - A 2xx answer's body is the JSV of the response object; an empty body gives Nothing.
// - An answer of status 400 or above throws WebServiceException with StatusCode. Its Message is
//   ResponseStatus.Message when the body is a JSV object {ResponseStatus:{...}}, else the body text itself (an
//   HttpResult(status, text) is sent as text/plain), else the status description.
using System;
using System.IO;
using System.Net;
using System.Text;
using ServiceStack.ServiceInterface.ServiceModel;
using ServiceStack.Text;

namespace ServiceStack.ServiceClient.Web
{
    public class JsvServiceClient
    {
        public const string JsvContentType = "application/jsv";

        private readonly string baseUri;
        private readonly CookieContainer cookies = new CookieContainer();

        public JsvServiceClient(string baseUri)
        {
            this.baseUri = baseUri.TrimEnd('/');
        }

        public TimeSpan? Timeout { get; set; }

        /// <summary>Nothing sends the requests straight to the server, with no proxy.</summary>
        public IWebProxy Proxy { get; set; }

        /// <summary>Kept for the v3 API; this stand-in has no credentials to send.</summary>
        public bool AlwaysSendBasicAuthHeader { get; set; }

        /// <summary>When true, cookies set by the server are sent back on later calls of this client.</summary>
        public bool StoreCookies { get; set; } = true;

        public TResponse Get<TResponse>(string relativeOrAbsoluteUrl) => Send<TResponse>("GET", relativeOrAbsoluteUrl, null);

        public TResponse Post<TResponse>(string relativeOrAbsoluteUrl, object request) => Send<TResponse>("POST", relativeOrAbsoluteUrl, request);

        public TResponse Put<TResponse>(string relativeOrAbsoluteUrl, object request) => Send<TResponse>("PUT", relativeOrAbsoluteUrl, request);

        public TResponse Delete<TResponse>(string relativeOrAbsoluteUrl) => Send<TResponse>("DELETE", relativeOrAbsoluteUrl, null);

        private string GetUrl(string relativeOrAbsoluteUrl)
        {
            if (relativeOrAbsoluteUrl.StartsWith("http:", StringComparison.OrdinalIgnoreCase) ||
                relativeOrAbsoluteUrl.StartsWith("https:", StringComparison.OrdinalIgnoreCase))
                return relativeOrAbsoluteUrl;
            return baseUri + "/" + relativeOrAbsoluteUrl.TrimStart('/');
        }

        private TResponse Send<TResponse>(string method, string relativeOrAbsoluteUrl, object request)
        {
            var req = (HttpWebRequest)WebRequest.Create(GetUrl(relativeOrAbsoluteUrl));
            req.Method = method;
            req.Accept = JsvContentType;
            req.Proxy = Proxy;
            if (StoreCookies) req.CookieContainer = cookies;
            if (Timeout.HasValue)
            {
                req.Timeout = (int)Timeout.Value.TotalMilliseconds;
                req.ReadWriteTimeout = req.Timeout;
            }

            if (request != null)
            {
                // Sent without __type info, read as the declared types: ServiceStack.Text refuses a runtime type it finds
                // (005 sends its DatabaseExt rows as the ServerDatabase of BackupOneRequest and DatabaseSafeCopyRequest).
                string jsv;
                using (JsConfig.With(new Config { ExcludeTypeInfo = true })) jsv = TypeSerializer.SerializeToString(request, request.GetType());
                var body = Encoding.UTF8.GetBytes(jsv);
                req.ContentType = JsvContentType;
                req.ContentLength = body.Length;
                using (var rs = req.GetRequestStream()) rs.Write(body, 0, body.Length);
            }
            else if (method == "POST" || method == "PUT")
            {
                req.ContentLength = 0;
            }

            try
            {
                using (var rsp = (HttpWebResponse)req.GetResponse())
                {
                    var text = ReadBody(rsp);
                    return string.IsNullOrEmpty(text) ? default(TResponse) : TypeSerializer.DeserializeFromString<TResponse>(text);
                }
            }
            catch (WebException ex) when (ex.Response is HttpWebResponse errorResponse)
            {
                using (errorResponse) throw ToWebServiceException(errorResponse, ex);
            }
        }

        private static string ReadBody(HttpWebResponse rsp)
        {
            using (var reader = new StreamReader(rsp.GetResponseStream(), Encoding.UTF8))
                return reader.ReadToEnd();
        }

        private class ErrorResponse
        {
            public ResponseStatus ResponseStatus { get; set; }
        }

        private static WebServiceException ToWebServiceException(HttpWebResponse rsp, WebException ex)
        {
            var message = rsp.StatusDescription;
            var body = ReadBody(rsp);
            if (body.TrimStart().StartsWith("{"))
            {
                var error = TypeSerializer.DeserializeFromString<ErrorResponse>(body);
                if (error?.ResponseStatus?.Message != null) message = error.ResponseStatus.Message;
            }
            else if (body.Length > 0)
            {
                message = body;
            }
            return new WebServiceException(message, ex) { StatusCode = (int)rsp.StatusCode };
        }
    }
}
