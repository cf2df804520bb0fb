// Stand-in for ServiceStack v3 ICacheClient / MemoryCacheClient (ServiceStack.CacheAccess), outside code not to be had
// here: an in-memory key/value cache.
using System.Collections.Concurrent;

namespace ServiceStack.CacheAccess
{
    public interface ICacheClient
    {
        T Get<T>(string key);
        bool Set<T>(string key, T value);
        bool Remove(string key);
    }
}

namespace ServiceStack.CacheAccess.Providers
{
    public class MemoryCacheClient : ICacheClient
    {
        private readonly ConcurrentDictionary<string, object> items = new ConcurrentDictionary<string, object>();

        public T Get<T>(string key) => items.TryGetValue(key, out var o) ? (T)o : default(T);

        public bool Set<T>(string key, T value)
        {
            items[key] = value;
            return true;
        }

        public bool Remove(string key) => items.TryRemove(key, out _);
    }
}
