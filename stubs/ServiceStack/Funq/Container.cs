// Stand-in for the Funq IoC container of ServiceStack v3, outside code not to be had here. Register keeps one instance
// per type; types registered as auto-wired (the services the host finds) are made anew on each Resolve, and their
// public settable properties whose type has a registered instance are filled in.
using System;
using System.Collections.Generic;

namespace Funq
{
    public class ResolutionException : Exception
    {
        public ResolutionException(Type type) : base("Required dependency of type " + type.FullName + " could not be resolved.") { }
    }

    public class Container
    {
        private readonly Dictionary<Type, object> instances = new Dictionary<Type, object>();
        private readonly HashSet<Type> autoWired = new HashSet<Type>();

        public void Register<TService>(TService instance)
        {
            lock (instances) instances[typeof(TService)] = instance;
        }

        public void RegisterAutoWiredType(Type serviceType)
        {
            lock (instances) autoWired.Add(serviceType);
        }

        public TService Resolve<TService>()
        {
            var o = TryResolve(typeof(TService));
            if (o == null) throw new ResolutionException(typeof(TService));
            return (TService)o;
        }

        public TService TryResolve<TService>() => (TService)TryResolve(typeof(TService));

        public object TryResolve(Type type)
        {
            bool make;
            lock (instances)
            {
                if (instances.TryGetValue(type, out var o)) return o;
                make = autoWired.Contains(type);
            }
            if (!make) return null;
            var inst = Activator.CreateInstance(type);
            AutoWire(inst);
            return inst;
        }

        public void AutoWire(object instance)
        {
            foreach (var p in instance.GetType().GetProperties())
            {
                if (!p.CanWrite || p.GetIndexParameters().Length > 0 || p.GetSetMethod() == null) continue;
                object value;
                lock (instances) if (!instances.TryGetValue(p.PropertyType, out value)) continue;
                p.SetValue(instance, value, null);
            }
        }
    }
}
