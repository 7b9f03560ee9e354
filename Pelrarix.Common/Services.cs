using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using Aladdin.HASP;

namespace Pelrarix.Common.Cache
{
    public interface ICacheManager
    {
        ICached<T> GetCache<T>(Type host);
    }

    public interface ICached<T>
    {
        T Find(string key);
        void Set(string key, T value);
        T Get(string key, Func<T> function);
        void Remove(string key);
        void Clear();
        ICollection<T> Values { get; }
    }

    /// <summary>In-memory caches, one per owning class and value type, shared by everyone who asks for the same one.</summary>
    public class CacheManager : ICacheManager
    {
        private readonly ConcurrentDictionary<string, object> _caches = new ConcurrentDictionary<string, object>();

        public ICached<T> GetCache<T>(Type host)
        {
            return (ICached<T>)_caches.GetOrAdd(host.FullName + "|" + typeof(T).FullName, k => new Cached<T>());
        }
    }

    public class Cached<T> : ICached<T>
    {
        private readonly ConcurrentDictionary<string, T> _store = new ConcurrentDictionary<string, T>();

        public T Find(string key)
        {
            return _store.TryGetValue(key, out var value) ? value : default(T);
        }

        public void Set(string key, T value)
        {
            _store[key] = value;
        }

        public T Get(string key, Func<T> function)
        {
            return _store.GetOrAdd(key, k => function());
        }

        public void Remove(string key)
        {
            _store.TryRemove(key, out _);
        }

        public void Clear()
        {
            _store.Clear();
        }

        public ICollection<T> Values
        {
            get { return _store.Values; }
        }
    }
}

namespace Pelrarix.Common.Disk
{
    public interface IDiskProvider
    {
        bool FolderExists(string path);
        bool FileExists(string path);
        Stream OpenReadStream(string path);
        Stream OpenWriteStream(string path);
        void DeleteFile(string path);
        void EnsureFolder(string path);
        string ReadAllText(string path);
    }

    public class DiskProvider : IDiskProvider
    {
        public bool FolderExists(string path)
        {
            return Directory.Exists(path);
        }

        public bool FileExists(string path)
        {
            return File.Exists(path);
        }

        public Stream OpenReadStream(string path)
        {
            return File.OpenRead(path);
        }

        public Stream OpenWriteStream(string path)
        {
            return File.Open(path, FileMode.Create);
        }

        public void DeleteFile(string path)
        {
            File.Delete(path);
        }

        public void EnsureFolder(string path)
        {
            Directory.CreateDirectory(path);
        }

        public string ReadAllText(string path)
        {
            return File.ReadAllText(path);
        }
    }
}

namespace Pelrarix.Common.Licensing
{
    public enum Feature
    {
        PushBullet = 11,
        PushbulletAlerts = 11
    }

    public enum LicenseFeatureEnum
    {
        PushBullet = 11
    }

    public interface ILicenseChecker
    {
        bool CheckFeature(int feature);
        bool CheckFeature(Feature feature);
        bool CheckFeature(LicenseFeatureEnum feature);
    }

    /// <summary>A feature is granted when the licence dongle grants it (as 023 asks it for its own feature).</summary>
    public class LicenseChecker : ILicenseChecker
    {
        public bool CheckFeature(int feature)
        {
            using (var hasp = new Hasp(HaspFeature.FromFeature(feature)))
            {
                return hasp.Login("<HASP_VENDOR_CODE>") == HaspStatus.StatusOk;
            }
        }

        public bool CheckFeature(Feature feature)
        {
            return CheckFeature((int)feature);
        }

        public bool CheckFeature(LicenseFeatureEnum feature)
        {
            return CheckFeature((int)feature);
        }
    }
}
