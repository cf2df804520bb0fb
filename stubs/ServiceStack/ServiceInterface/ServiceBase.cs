// Stand-in for ServiceStack v3 service base classes (ServiceStack.ServiceInterface), outside code not to be had here.
// The host finds every concrete subclass of ServiceBase<TRequest> in its assemblies and runs it for TRequest:
// ServiceBase runs Run for every verb; RestServiceBase runs OnGet/OnPost/OnPut/OnDelete, each of which falls back
// to Run, and its Run answers 405.
using System;
using System.Net;
using Funq;
using ServiceStack.Common.Web;
using ServiceStack.ServiceHost;

namespace ServiceStack.ServiceInterface
{
    internal interface IServiceRunner
    {
        void Prepare(Container container, IRequestContext requestContext);
        object Execute(string httpMethod, object request);
    }

    public abstract class ServiceBase<TRequest> : IServiceRunner
    {
        private Container container;

        /// <summary>Null when the service is not running for an HTTP request.</summary>
        public IRequestContext RequestContext { get; set; }

        protected abstract object Run(TRequest request);

        /// <summary>An instance from the host's container; a service gets this request's context.</summary>
        public T ResolveService<T>()
        {
            var s = container == null ? default(T) : container.Resolve<T>();
            if (s is IServiceRunner runner) runner.Prepare(container, RequestContext);
            return s;
        }

        internal virtual object Dispatch(string httpMethod, TRequest request) => Run(request);

        void IServiceRunner.Prepare(Container c, IRequestContext requestContext)
        {
            container = c;
            RequestContext = requestContext;
        }

        object IServiceRunner.Execute(string httpMethod, object request) => Dispatch(httpMethod, (TRequest)request);
    }

    public abstract class RestServiceBase<TRequest> : ServiceBase<TRequest>
    {
        public virtual object OnGet(TRequest request) => Run(request);
        public virtual object OnPost(TRequest request) => Run(request);
        public virtual object OnPut(TRequest request) => Run(request);
        public virtual object OnDelete(TRequest request) => Run(request);

        protected override object Run(TRequest request) =>
            new HttpResult(HttpStatusCode.MethodNotAllowed, "Method not allowed: " + typeof(TRequest).Name);

        internal override object Dispatch(string httpMethod, TRequest request)
        {
            switch (httpMethod)
            {
                case "GET": return OnGet(request);
                case "POST": return OnPost(request);
                case "PUT": return OnPut(request);
                case "DELETE": return OnDelete(request);
                default: return Run(request);
            }
        }
    }

    /// <summary>
    /// Put on a service class or a request class: Execute runs before the service; a filter that closes the
    /// response ends the request there.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class, Inherited = true, AllowMultiple = true)]
    public abstract class RequestFilterAttribute : Attribute
    {
        public int Priority { get; set; }

        public abstract void Execute(IHttpRequest req, IHttpResponse res, object requestDto);
    }
}
