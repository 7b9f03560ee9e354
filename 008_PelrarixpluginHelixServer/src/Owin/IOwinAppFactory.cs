/*
 * Creates an OWIN app for a list of URLs and returns it as an IDisposable.
 */
using System;
using System.Collections.Generic;

namespace Pelrarix.plugin.HelixServer.Owin
{
    public interface IOwinAppFactory
    {
        IDisposable CreateApp(List<string> urls);
    }
}
