// Stand-in for the tus client library (namespace TusClient) that 009_ValvaNix calls: a small tus 1.0 client
// over HttpWebRequest, with only the members ValvaNixBackupClient uses.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;

namespace TusClient
{
    public class TusException : Exception
    {
        public HttpStatusCode statuscode;
        public string ResponseContent;

        public TusException(string message, HttpStatusCode statuscode = 0, string responseContent = "") : base(message)
        {
            this.statuscode = statuscode;
            ResponseContent = responseContent;
        }

        public string FullMessage
        {
            get { return $"{Message} ({(int)statuscode} {statuscode}) {ResponseContent}".Trim(); }
        }
    }

    public class TusHTTPRequest
    {
        public string URL;
        public string Method = "GET";
        public Dictionary<string, string> Headers = new Dictionary<string, string>();
        public byte[] BodyBytes = new byte[0];

        public TusHTTPRequest(string url)
        {
            URL = url;
        }
    }

    public class TusHTTPResponse
    {
        public byte[] ResponseBytes = new byte[0];
        public HttpStatusCode StatusCode;
        public Dictionary<string, string> Headers = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
    }

    public class TusHTTPClient
    {
        /// <summary>Sends the request; any status outside 2xx throws a TusException carrying that status.</summary>
        public TusHTTPResponse PerformRequest(TusHTTPRequest req)
        {
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(req.URL);
            request.Method = req.Method;
            request.AllowAutoRedirect = false;
            foreach (KeyValuePair<string, string> h in req.Headers)
            {
                if (h.Key == "Content-Type") request.ContentType = h.Value;
                else request.Headers[h.Key] = h.Value;
            }
            if (req.Method == "POST" || req.Method == "PATCH")
            {
                request.ContentLength = req.BodyBytes.Length;
                using (Stream s = request.GetRequestStream()) s.Write(req.BodyBytes, 0, req.BodyBytes.Length);
            }
            HttpWebResponse response;
            try
            {
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (WebException ex) when (ex.Response is HttpWebResponse)
            {
                response = (HttpWebResponse)ex.Response;
            }
            catch (WebException ex)
            {
                throw new TusException(ex.Message);
            }
            using (response)
            {
                TusHTTPResponse resp = new TusHTTPResponse { StatusCode = response.StatusCode };
                foreach (string k in response.Headers.AllKeys) resp.Headers[k] = response.Headers[k];
                using (Stream s = response.GetResponseStream())
                using (MemoryStream ms = new MemoryStream())
                {
                    if (s != null) s.CopyTo(ms);
                    resp.ResponseBytes = ms.ToArray();
                }
                if ((int)resp.StatusCode < 200 || (int)resp.StatusCode > 299)
                    throw new TusException($"{req.Method} {req.URL} failed", resp.StatusCode, Encoding.UTF8.GetString(resp.ResponseBytes));
                return resp;
            }
        }
    }

    public class TusClient
    {
        public delegate void UploadingEvent(long bytesTransferred, long bytesTotal);
        public event UploadingEvent Uploading;

        public int ChunkSize = 5 * 1024 * 1024;
        private volatile bool cancelled;

        TusHTTPRequest NewRequest(string url, string method)
        {
            TusHTTPRequest req = new TusHTTPRequest(url) { Method = method };
            req.Headers["Tus-Resumable"] = "1.0.0";
            return req;
        }

        /// <summary>HEAD on an upload; a missing upload comes back as its status, not as an exception.</summary>
        public TusHTTPResponse Head(string url)
        {
            try
            {
                return new TusHTTPClient().PerformRequest(NewRequest(url, "HEAD"));
            }
            catch (TusException ex)
            {
                return new TusHTTPResponse { StatusCode = ex.statuscode };
            }
        }

        /// <summary>Creates the upload (tus creation extension) and returns its URL.</summary>
        public string Create(string url, FileInfo file, Dictionary<string, string> metadata)
        {
            TusHTTPRequest req = NewRequest(url, "POST");
            req.Headers["Upload-Length"] = file.Length.ToString();
            req.Headers["Upload-Metadata"] = string.Join(",", metadata.Select(kv => kv.Key + " " + Convert.ToBase64String(Encoding.UTF8.GetBytes(kv.Value ?? ""))));
            TusHTTPResponse resp = new TusHTTPClient().PerformRequest(req);
            string location;
            if (!resp.Headers.TryGetValue("Location", out location))
                throw new TusException("Location header missing", resp.StatusCode);
            return new Uri(new Uri(url), location).ToString();
        }

        /// <summary>Sends the file from the offset the server reports, in PATCH chunks.</summary>
        public void Upload(string url, FileInfo file)
        {
            cancelled = false;
            TusHTTPResponse head = new TusHTTPClient().PerformRequest(NewRequest(url, "HEAD"));
            long offset = long.Parse(head.Headers["Upload-Offset"]);
            using (FileStream fs = file.OpenRead())
            {
                byte[] buffer = new byte[ChunkSize];
                while (offset < fs.Length)
                {
                    if (cancelled) throw new TusException("Upload cancelled");
                    fs.Seek(offset, SeekOrigin.Begin);
                    int n = fs.Read(buffer, 0, buffer.Length);
                    TusHTTPRequest req = NewRequest(url, "PATCH");
                    req.Headers["Upload-Offset"] = offset.ToString();
                    req.Headers["Content-Type"] = "application/offset+octet-stream";
                    req.BodyBytes = buffer.Take(n).ToArray();
                    TusHTTPResponse resp = new TusHTTPClient().PerformRequest(req);
                    offset = long.Parse(resp.Headers["Upload-Offset"]);
                    Uploading?.Invoke(offset, fs.Length);
                }
            }
        }

        public void Cancel()
        {
            cancelled = true;
        }
    }
}
