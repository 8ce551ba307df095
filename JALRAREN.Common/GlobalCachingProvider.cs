/*
 * One shared instance wraps a thread-safe string-keyed dictionary. GetItem gives null for an
 * absent key, and AddItem overwrites any value already held. Nothing here removes entries, so they
 * last as long as the process.
 */
namespace JALRAREN.Common.Caching.GlobalCaching
{
    using System.Collections.Concurrent;

    /// <summary>
    /// The process-wide in-memory store that the service clients keep their answered points in.
    /// </summary>
    public class GlobalCachingProvider
    {
        private static readonly GlobalCachingProvider instance = new GlobalCachingProvider();
        private readonly ConcurrentDictionary<string, object> items = new ConcurrentDictionary<string, object>();

        public static GlobalCachingProvider Instance
        {
            get { return instance; }
        }

        public object GetItem(string key)
        {
            object value;
            return items.TryGetValue(key, out value) ? value : null;
        }

        public void AddItem(string key, object value)
        {
            items[key] = value;
        }
    }
}
