// Stand-in for the ValvaNix cloud backup server that 009_ValvaNix uploads to: an HttpListener on 127.0.0.1 that
// keeps each upload and its tus metadata on disk. It serves GET /api/publickey, GET /backup/fileidbyhash/{hash},
// HEAD/POST/PATCH /backup/upload/{id}. It does not decrypt; its RSA key is kept in the storage folder.
// Run: mono CloudBackupServer.exe <port> <storage folder>
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;

namespace CloudBackupServer
{
    public class BackupServer
    {
        public readonly string Folder;
        public readonly string Url;
        public readonly RSACryptoServiceProvider Key = new RSACryptoServiceProvider(2048);
        readonly HttpListener listener = new HttpListener();
        readonly object sync = new object();

        public BackupServer(int port, string folder)
        {
            Folder = folder;
            Directory.CreateDirectory(folder);
            string keyfile = Path.Combine(folder, "server-key.xml");
            if (File.Exists(keyfile)) Key.FromXmlString(File.ReadAllText(keyfile));
            else File.WriteAllText(keyfile, Key.ToXmlString(true));
            Url = $"http://127.0.0.1:{port}";
            listener.Prefixes.Add(Url + "/");
        }

        public static void Main(string[] args)
        {
            BackupServer s = new BackupServer(int.Parse(args[0]), args[1]);
            s.Start();
            Console.WriteLine("CloudBackupServer listening on " + s.Url);
            System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
        }

        public void Start()
        {
            listener.Start();
            listener.BeginGetContext(OnContext, null);
        }

        public void Stop()
        {
            listener.Close();
        }

        void OnContext(IAsyncResult ar)
        {
            HttpListenerContext ctx;
            try { ctx = listener.EndGetContext(ar); } catch (Exception) { return; }
            listener.BeginGetContext(OnContext, null);
            try
            {
                lock (sync) Handle(ctx.Request, ctx.Response);
            }
            catch (Exception ex)
            {
                ctx.Response.StatusCode = 500;
                Write(ctx.Response, Json(false, ex.Message));
            }
            ctx.Response.Close();
        }

        public string DataFile(string id) { return Path.Combine(Folder, id + ".data"); }
        string MetaFile(string id) { return Path.Combine(Folder, id + ".meta"); }

        /// <summary>The tus metadata of an upload, decoded (first line of the .meta file is Upload-Length).</summary>
        public Dictionary<string, string> Metadata(string id)
        {
            string header = File.ReadAllLines(MetaFile(id))[1];
            return header.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(p => p.Trim().Split(' '))
                .ToDictionary(p => p[0], p => p.Length > 1 ? Encoding.UTF8.GetString(Convert.FromBase64String(p[1])) : "");
        }

        long UploadLength(string id) { return long.Parse(File.ReadAllLines(MetaFile(id))[0]); }

        /// <summary>Ids of completed uploads.</summary>
        public List<string> Uploads()
        {
            return Directory.GetFiles(Folder, "*.meta").Select(Path.GetFileNameWithoutExtension)
                .Where(id => new FileInfo(DataFile(id)).Length == UploadLength(id)).ToList();
        }

        /// <summary>The completed upload holding the plaintext file with this SHA-256, or null.</summary>
        public string FindByHash(string hash)
        {
            return Uploads().FirstOrDefault(id => string.Equals(Metadata(id)["hash"], hash, StringComparison.OrdinalIgnoreCase));
        }

        void Handle(HttpListenerRequest req, HttpListenerResponse resp)
        {
            string[] seg = req.Url.AbsolutePath.Trim('/').Split('/');
            resp.Headers["Tus-Resumable"] = "1.0.0";
            if (req.HttpMethod == "GET" && req.Url.AbsolutePath == "/api/publickey")
            {
                Write(resp, "{\"success\":true,\"message\":\"\",\"public_key\":\"" + PublicKeyPem().Replace("\n", "\\n") + "\"}");
            }
            else if (req.HttpMethod == "GET" && seg.Length == 3 && seg[0] == "backup" && seg[1] == "fileidbyhash")
            {
                string id = FindByHash(seg[2]);
                if (id == null) { resp.StatusCode = 404; Write(resp, Json(false, "not found")); }
                else Write(resp, "{\"success\":true,\"message\":\"\",\"fileid\":\"" + id + "\"}");
            }
            else if (seg.Length == 3 && seg[0] == "backup" && seg[1] == "upload" && seg[2].All(Uri.IsHexDigit))
            {
                Upload(seg[2], req, resp);
            }
            else
            {
                resp.StatusCode = 404;
                Write(resp, Json(false, "unknown route"));
            }
        }

        void Upload(string id, HttpListenerRequest req, HttpListenerResponse resp)
        {
            bool exists = File.Exists(MetaFile(id));
            switch (req.HttpMethod)
            {
                case "HEAD":
                    if (!exists) { resp.StatusCode = 404; return; }
                    resp.StatusCode = 200;
                    resp.Headers["Upload-Offset"] = new FileInfo(DataFile(id)).Length.ToString();
                    resp.Headers["Upload-Length"] = UploadLength(id).ToString();
                    resp.Headers["Cache-Control"] = "no-store";
                    return;
                case "POST":
                    long length = long.Parse(req.Headers["Upload-Length"]);
                    File.WriteAllLines(MetaFile(id), new[] { length.ToString(), req.Headers["Upload-Metadata"] ?? "" });
                    File.WriteAllBytes(DataFile(id), new byte[0]);
                    resp.StatusCode = 201;
                    resp.Headers["Location"] = "/backup/upload/" + id;
                    return;
                case "PATCH":
                    if (!exists) { resp.StatusCode = 404; return; }
                    long offset = long.Parse(req.Headers["Upload-Offset"]);
                    using (FileStream fs = new FileStream(DataFile(id), FileMode.Append))
                    {
                        if (offset != fs.Length) { resp.StatusCode = 409; return; }
                        req.InputStream.CopyTo(fs);
                        if (fs.Length > UploadLength(id)) { fs.SetLength(offset); resp.StatusCode = 400; return; }
                        resp.StatusCode = 204;
                        resp.Headers["Upload-Offset"] = fs.Length.ToString();
                    }
                    return;
                default:
                    resp.StatusCode = 405;
                    return;
            }
        }

        static string Json(bool success, string message)
        {
            return "{\"success\":" + (success ? "true" : "false") + ",\"message\":\"" + message.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"}";
        }

        static void Write(HttpListenerResponse resp, string json)
        {
            byte[] b = Encoding.UTF8.GetBytes(json);
            resp.ContentType = "application/json";
            resp.ContentLength64 = b.Length;
            resp.OutputStream.Write(b, 0, b.Length);
        }

        /// <summary>The public key as a PEM SubjectPublicKeyInfo (DER written by hand; net48 has no exporter).</summary>
        public string PublicKeyPem()
        {
            RSAParameters p = Key.ExportParameters(false);
            byte[] rsaKey = Der(0x30, Der(0x02, Integer(p.Modulus)).Concat(Der(0x02, Integer(p.Exponent))).ToArray());
            byte[] algo = { 0x30, 0x0D, 0x06, 0x09, 0x2A, 0x86, 0x48, 0x86, 0xF7, 0x0D, 0x01, 0x01, 0x01, 0x05, 0x00 };
            byte[] spki = Der(0x30, algo.Concat(Der(0x03, new byte[] { 0 }.Concat(rsaKey).ToArray())).ToArray());
            string b64 = Convert.ToBase64String(spki, Base64FormattingOptions.InsertLineBreaks).Replace("\r\n", "\n");
            return "-----BEGIN PUBLIC KEY-----\n" + b64 + "\n-----END PUBLIC KEY-----";
        }

        static byte[] Integer(byte[] v)
        {
            return v[0] >= 0x80 ? new byte[] { 0 }.Concat(v).ToArray() : v;
        }

        static byte[] Der(byte tag, byte[] content)
        {
            List<byte> r = new List<byte> { tag };
            int n = content.Length;
            if (n < 0x80) r.Add((byte)n);
            else if (n < 0x100) { r.Add(0x81); r.Add((byte)n); }
            else { r.Add(0x82); r.Add((byte)(n >> 8)); r.Add((byte)n); }
            r.AddRange(content);
            return r.ToArray();
        }
    }
}
