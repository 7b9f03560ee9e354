using System;
using System.Security.Cryptography;
using System.Text;
using Pelrarix.Common.Composition;
using Pelrarix.Common.Messaging;

namespace Pelrarix.Core.LifeCycle
{
    /// <summary>The plug-ins' assemblies are in the container: a plug-in may register its own services.</summary>
    public class PluginLoadedEvent : IEvent
    {
        public PluginLoadedEvent(IContainer container)
        {
            Container = container;
        }

        public IContainer Container { get; private set; }
    }

    public class PluginStartEvent : IEvent
    {
    }

    public class PluginStopEvent : IEvent
    {
    }

    public class ApplicationStartedEvent : IEvent
    {
    }

    public class ApplicationShutdownRequested : IEvent
    {
    }

    /// <summary>The application cannot go on; its message says why.</summary>
    public class TerminateApplicationException : Exception
    {
        public TerminateApplicationException(string message, Exception innerException = null)
            : base(message, innerException)
        {
        }
    }
}

namespace Pelrarix.Core
{
    public static class Security
    {
        /// <summary>The SHA-256 hash of the UTF-8 text, as lower-case hexadecimal.</summary>
        public static string SHA256Hash(string text)
        {
            using (var sha = SHA256.Create())
            {
                var hash = new StringBuilder();
                foreach (var b in sha.ComputeHash(Encoding.UTF8.GetBytes(text))) hash.Append(b.ToString("x2"));
                return hash.ToString();
            }
        }
    }
}
