/*
 * Base for MJPEG sources that configure an added filter by giving it an HTTP URL and a timeout.
 * The interface's graph-builder overload drops the builder and calls the public virtual overload.
 * By default that overload keeps only the connection arguments and calls the protected one. The
 * protected one builds the URL from GetCommonUrl plus UrlLocation, a path that derived classes
 * fill in.
 */
using System;
using DirectShowLib;
using MVIPCameraSource;

namespace SollaRix
{
    public abstract class MjpegCamera : IPelrarixSource
    {
        #region private fields

        private static readonly Guid MjpegSourceGuid = new Guid("{6936D0E3-2723-4501-AF75-2876CF3A4E2C}");

        #endregion

        #region protected fields

        protected string UrlLocation;

        #endregion
        #region IPelrarixSource implementation

        public Guid FilterGuid => MjpegSourceGuid;

        public Guid SubType => MediaSubType.MJPG;

        #endregion

        #region IPelrarixSource Members

        protected virtual IBaseFilter ConfigureSource(IBaseFilter baseFilter, string user, string pass, string address, int port, int timeout)
        {
            // A filter without that interface is returned unconfigured, and no error is raised.
            if (!(baseFilter is IMVIPCameraSource3 mvipSource)) return baseFilter;
            // The timeout arrives in milliseconds and is divided by 1000 with integer division:
            // 15000 gives 15 and 999 gives 0.
            mvipSource.Timeout = timeout/1000;
            var commonUrl = GetCommonUrl(user,pass,address,port);
            // If UrlLocation is null, the interpolation adds nothing, so the URL is only scheme,
            // host and port.
            mvipSource.URL =  $"{commonUrl}{UrlLocation}";
            return baseFilter;
        }

        protected string GetCommonUrl(string user, string pass, string address, int port)
        {
            // Credentials are put into the URL only when both user and pass are non-empty; a user
            // with an empty pass gives the form without credentials.
            return string.IsNullOrEmpty(user) || string.IsNullOrEmpty(pass)
                ? $"http://{address}:{port}"
                : $"http://{user}:{pass}@{address}:{port}";
        }

        /// <summary>
        /// Width, height, fps and optional are ignored here; overriding this overload lets a
        /// derived source use them.
        /// </summary>
        public virtual IBaseFilter ConfigureSource(IBaseFilter baseFilter, string user, string pass, string address, int port, int width, int height, int fps, int timeout, string optional)
        {
            return ConfigureSource(baseFilter, user, pass, address, port, timeout);
        }
        #endregion

        public IBaseFilter ConfigureSource(IGraphBuilder graphBuilder, IBaseFilter baseFilter, string user, string pass, string address, int port, int width, int height, int fps,
            int timeout, string optional)
        {
            return ConfigureSource(baseFilter, user, pass, address, port, width, height, fps, timeout, optional);
        }
    }
}
