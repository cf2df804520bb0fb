// Stand-in for the ServiceStack v3 self-host (ServiceStack.WebHost.Endpoints.AppHostHttpListenerBase), outside code not
// to be had here. It listens with HttpListener, finds the services (subclasses of ServiceBase<TRequest>) in the
// assemblies it is given, matches the path against the routes added with Routes.Add<TRequest>(path) ({Var} segments
// fill the request's properties), builds the request from the body (JSV or JSON by Content-Type), the query string and
// the path, runs the request filters and the service for the HTTP verb, and writes the result as JSV when the client
// asks for application/jsv (JsvServiceClient), else as JSON. Serialization is handed on to ServiceStack.Text.
// Errors: an HttpResult(status, text) answers that status with the text as a text/plain body; an exception answers
// 500 (400 for ArgumentException) with {ResponseStatus:{ErrorCode,Message,StackTrace}}.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Text;
using System.Threading;
using Funq;
using ServiceStack.Common.Web;
using ServiceStack.ServiceHost;
using ServiceStack.ServiceInterface;
using ServiceStack.ServiceInterface.ServiceModel;
using ServiceStack.Text;

namespace ServiceStack.WebHost.Endpoints
{
    public class EndpointHostConfig
    {
        /// <summary>Asked in order before route matching; the first handler returned serves the request.</summary>
        public List<Func<IHttpRequest, System.Web.IHttpHandler>> RawHttpHandlers { get; } = new List<Func<IHttpRequest, System.Web.IHttpHandler>>();
    }

    /// <summary>A raw handler the listener host can run: it writes the whole answer itself.</summary>
    public interface IServiceStackHttpHandler
    {
        void ProcessRequest(IHttpRequest httpReq, IHttpResponse httpRes, string operationName);
    }

    public interface IServiceRoutes
    {
        IServiceRoutes Add<TRequest>(string restPath);

        /// <summary>verbs: comma-separated, e.g. "GET,POST"; null for any.</summary>
        IServiceRoutes Add<TRequest>(string restPath, string verbs);
    }

    public abstract class AppHostHttpListenerBase : IDisposable
    {
        private readonly Assembly[] assembliesWithServices;
        private readonly Dictionary<Type, Type> serviceByRequest = new Dictionary<Type, Type>();
        private readonly RouteTable routes = new RouteTable();
        private EndpointHostConfig config = new EndpointHostConfig();
        private HttpListener listener;
        private Thread listenThread;

        protected AppHostHttpListenerBase(string serviceName, params Assembly[] assembliesWithServices)
        {
            ServiceName = serviceName;
            this.assembliesWithServices = assembliesWithServices;
        }

        public string ServiceName { get; }
        public Container Container { get; } = new Container();
        public IServiceRoutes Routes => routes;

        public abstract void Configure(Container container);

        public void SetConfig(EndpointHostConfig config) => this.config = config;

        /// <summary>Finds the services, registers them in the container, then runs Configure.</summary>
        public void Init()
        {
            foreach (var asm in assembliesWithServices)
            {
                Type[] types;
                try { types = asm.GetTypes(); }
                catch (ReflectionTypeLoadException ex) { types = ex.Types.Where(t => t != null).ToArray(); }
                foreach (var t in types)
                {
                    if (t.IsAbstract || t.IsGenericTypeDefinition) continue;
                    var requestType = RequestTypeOf(t);
                    if (requestType == null) continue;
                    serviceByRequest[requestType] = t;
                    Container.RegisterAutoWiredType(t);
                }
            }
            Configure(Container);
        }

        private static Type RequestTypeOf(Type serviceType)
        {
            for (var b = serviceType.BaseType; b != null; b = b.BaseType)
                if (b.IsGenericType && b.GetGenericTypeDefinition() == typeof(ServiceBase<>)) return b.GetGenericArguments()[0];
            return null;
        }

        /// <summary>urlBase: an HttpListener prefix such as http://*:55503/.</summary>
        public void Start(string urlBase)
        {
            listener = new HttpListener();
            listener.Prefixes.Add(urlBase.EndsWith("/") ? urlBase : urlBase + "/");
            listener.Start();
            listenThread = new Thread(Listen) { IsBackground = true, Name = ServiceName };
            listenThread.Start();
        }

        public void Stop()
        {
            if (listener == null) return;
            var l = listener;
            listener = null;
            l.Close();
            listenThread.Join(5000);
        }

        public void Dispose() => Stop();

        private void Listen()
        {
            var l = listener;
            while (l != null && l.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = l.GetContext(); }
                catch (Exception) { return; }
                ThreadPool.QueueUserWorkItem(_ => Handle(ctx));
            }
        }

        private void Handle(HttpListenerContext ctx)
        {
            var req = new ListenerRequest(ctx.Request, Container);
            var res = new ListenerResponse(ctx.Response);
            var jsv = WantsJsv(ctx.Request);
            try
            {
                foreach (var raw in config.RawHttpHandlers)
                {
                    var handler = raw(req);
                    if (handler == null) continue;
                    if (!(handler is IServiceStackHttpHandler ssHandler))
                        throw new NotSupportedException("Raw handler " + handler.GetType().Name + " does not implement IServiceStackHttpHandler");
                    ssHandler.ProcessRequest(req, res, null);
                    return;
                }

                var match = routes.Find(req.PathInfo, req.HttpMethod);
                if (match == null || !serviceByRequest.TryGetValue(match.Route.RequestType, out var serviceType))
                {
                    WriteText(res, HttpStatusCode.NotFound, "Handler for Request not found: " + req.HttpMethod + " " + req.PathInfo);
                    return;
                }

                var dto = CreateRequest(match, req);
                foreach (var filter in Filters(serviceType, match.Route.RequestType))
                {
                    filter.Execute(req, res, dto);
                    if (res.IsClosed) return;
                }

                var service = Container.TryResolve(serviceType);
                ((IServiceRunner)service).Prepare(Container, req);
                var result = ((IServiceRunner)service).Execute(req.HttpMethod, dto);
                WriteResult(res, result, jsv);
            }
            catch (Exception ex)
            {
                if (ex is TargetInvocationException && ex.InnerException != null) ex = ex.InnerException;
                var status = ex is ArgumentException ? HttpStatusCode.BadRequest : HttpStatusCode.InternalServerError;
                var error = new ErrorResponse { ResponseStatus = new ResponseStatus { ErrorCode = ex.GetType().Name, Message = ex.Message, StackTrace = ex.StackTrace } };
                try { WriteObject(res, status, error, jsv); } catch (Exception) { }
            }
            finally
            {
                res.Close();
            }
        }

        private static IEnumerable<RequestFilterAttribute> Filters(Type serviceType, Type requestType) =>
            serviceType.GetCustomAttributes(typeof(RequestFilterAttribute), true)
                .Concat(requestType.GetCustomAttributes(typeof(RequestFilterAttribute), true))
                .Cast<RequestFilterAttribute>().OrderBy(f => f.Priority);

        private static bool WantsJsv(HttpListenerRequest r)
        {
            var format = r.QueryString["format"];
            if (format != null) return format.Equals("jsv", StringComparison.OrdinalIgnoreCase);
            return (r.AcceptTypes ?? new string[0]).Any(a => a.StartsWith("application/jsv", StringComparison.OrdinalIgnoreCase)) ||
                   (r.AcceptTypes == null && r.ContentType != null && r.ContentType.StartsWith("application/jsv", StringComparison.OrdinalIgnoreCase));
        }

        private static object CreateRequest(RouteMatch match, ListenerRequest req)
        {
            var type = match.Route.RequestType;
            object dto = null;
            var body = req.GetRawBody();
            if (body.Length > 0)
            {
                dto = req.ContentType != null && req.ContentType.IndexOf("json", StringComparison.OrdinalIgnoreCase) >= 0
                    ? JsonSerializer.DeserializeFromString(body, type)
                    : TypeSerializer.DeserializeFromString(body, type);
            }
            if (dto == null) dto = Activator.CreateInstance(type, true);
            foreach (string key in req.QueryString.AllKeys.Where(k => k != null)) SetProperty(dto, key, req.QueryString[key]);
            foreach (var pv in match.Variables) SetProperty(dto, pv.Key, pv.Value);
            return dto;
        }

        private static void SetProperty(object dto, string name, string value)
        {
            var p = dto.GetType().GetProperty(name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
            if (p == null || !p.CanWrite) return;
            p.SetValue(dto, p.PropertyType == typeof(string) ? value : TypeSerializer.DeserializeFromString(value, p.PropertyType), null);
        }

        private static void WriteResult(ListenerResponse res, object result, bool jsv)
        {
            if (result is HttpResult hr)
            {
                if (hr.FileInfo != null) WriteFile(res, hr.FileInfo, hr.AsAttachment);
                else if (hr.Response != null) WriteObject(res, hr.StatusCode, hr.Response, jsv);
                else WriteText(res, hr.StatusCode, hr.StatusDescription);
                return;
            }
            if (result == null)
            {
                res.StatusCode = (int)HttpStatusCode.NoContent;
                return;
            }
            if (result is string s)
            {
                WriteText(res, HttpStatusCode.OK, s);
                return;
            }
            WriteObject(res, HttpStatusCode.OK, result, jsv);
        }

        private static void WriteObject(ListenerResponse res, HttpStatusCode status, object o, bool jsv)
        {
            res.StatusCode = (int)status;
            res.ContentType = jsv ? "application/jsv; charset=utf-8" : "application/json; charset=utf-8";
            res.Write(jsv ? TypeSerializer.SerializeToString(o, o.GetType()) : JsonSerializer.SerializeToString(o, o.GetType()));
        }

        private static void WriteText(IHttpResponse res, HttpStatusCode status, string text)
        {
            res.StatusCode = (int)status;
            res.ContentType = "text/plain; charset=utf-8";
            if (!string.IsNullOrEmpty(text)) res.Write(text);
        }

        /// <summary>Sends a file's bytes; raw handlers use it too.</summary>
        public static void WriteFile(IHttpResponse res, FileInfo file, bool asAttachment)
        {
            if (!file.Exists)
            {
                WriteText(res, HttpStatusCode.NotFound, "File not found: " + file.Name);
                return;
            }
            res.StatusCode = (int)HttpStatusCode.OK;
            res.ContentType = "application/octet-stream";
            if (asAttachment) res.AddHeader("Content-Disposition", "attachment; filename=\"" + file.Name + "\"");
            using (var fs = file.OpenRead()) fs.CopyTo(res.OutputStream);
        }

        private class ErrorResponse
        {
            public ResponseStatus ResponseStatus { get; set; }
        }

        private class ListenerRequest : IHttpRequest, IRequestContext
        {
            private readonly HttpListenerRequest request;
            private readonly Container container;
            private string body;

            public ListenerRequest(HttpListenerRequest request, Container container)
            {
                this.request = request;
                this.container = container;
            }

            public string HttpMethod => request.HttpMethod.ToUpperInvariant();
            public string PathInfo => request.Url.AbsolutePath;
            public string AbsoluteUri => request.Url.AbsoluteUri;
            public string ContentType => request.ContentType;
            public NameValueCollection Headers => request.Headers;
            public NameValueCollection QueryString => request.QueryString;
            public string GetHeader(string name) => request.Headers[name];
            public T TryResolve<T>() => container.TryResolve<T>();

            public string GetRawBody()
            {
                if (body == null)
                {
                    if (!request.HasEntityBody) body = "";
                    else using (var r = new StreamReader(request.InputStream, request.ContentEncoding ?? Encoding.UTF8)) body = r.ReadToEnd();
                }
                return body;
            }
        }

        private class ListenerResponse : IHttpResponse
        {
            private readonly HttpListenerResponse response;

            public ListenerResponse(HttpListenerResponse response) { this.response = response; }

            public int StatusCode { get => response.StatusCode; set => response.StatusCode = value; }
            public string ContentType { get => response.ContentType; set => response.ContentType = value; }
            public Stream OutputStream => response.OutputStream;
            public bool IsClosed { get; private set; }
            public void AddHeader(string name, string value) => response.AddHeader(name, value);

            public void Write(string text)
            {
                var bytes = Encoding.UTF8.GetBytes(text);
                response.OutputStream.Write(bytes, 0, bytes.Length);
            }

            public void Close()
            {
                if (IsClosed) return;
                IsClosed = true;
                try { response.Close(); } catch (Exception) { }
            }
        }

        private class Route
        {
            public Type RequestType;
            public string[] Segments;
            public HashSet<string> Verbs;
        }

        private class RouteMatch
        {
            public Route Route;
            public Dictionary<string, string> Variables;
        }

        private class RouteTable : IServiceRoutes
        {
            private readonly List<Route> list = new List<Route>();

            public IServiceRoutes Add<TRequest>(string restPath) => Add<TRequest>(restPath, null);

            public IServiceRoutes Add<TRequest>(string restPath, string verbs)
            {
                list.Add(new Route
                {
                    RequestType = typeof(TRequest),
                    Segments = Split(restPath),
                    Verbs = verbs == null ? null : new HashSet<string>(verbs.Split(',').Select(v => v.Trim().ToUpperInvariant())),
                });
                return this;
            }

            private static string[] Split(string path) => path.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);

            private static bool IsVariable(string segment) => segment.StartsWith("{") && segment.EndsWith("}");

            /// <summary>The route with as many segments as the path whose literal segments all match; most literals win.</summary>
            public RouteMatch Find(string path, string verb)
            {
                var segments = Split(path);
                Route best = null;
                var bestScore = -1;
                foreach (var r in list)
                {
                    if (r.Segments.Length != segments.Length) continue;
                    if (r.Verbs != null && !r.Verbs.Contains(verb)) continue;
                    var score = 0;
                    for (var i = 0; i < segments.Length && score >= 0; i++)
                    {
                        if (IsVariable(r.Segments[i])) continue;
                        score = string.Equals(r.Segments[i], segments[i], StringComparison.OrdinalIgnoreCase) ? score + 1 : -1;
                    }
                    if (score > bestScore)
                    {
                        best = r;
                        bestScore = score;
                    }
                }
                if (best == null) return null;
                var vars = new Dictionary<string, string>();
                for (var i = 0; i < segments.Length; i++)
                    if (IsVariable(best.Segments[i])) vars[best.Segments[i].Trim('{', '}')] = Uri.UnescapeDataString(segments[i]);
                return new RouteMatch { Route = best, Variables = vars };
            }
        }
    }
}
