namespace Pelrarix.OpsCenter
{
    using System;
    using System.Windows;
    using NLog;
    using Pelco.Phoenix.PluginHostInterfaces;
    using Pelrarix.Common.Composition;
    using Pelrarix.Common.EnvironmentInfo;
    using Pelrarix.Common.Instrumentation;
    using Pelrarix.Common.Serializer;
    using Pelrarix.Core.Messaging.Events;
    using Pelrarix.OpsCenter.Log;

    /// <summary>
    ///     Main plugin class
    /// </summary>
    public class PelrarixPlugin : PluginBase, IOCCPlugin1, IOCCPluginPlaybackNotifications, IOCCPluginOverlay
    {
        /// <summary>
        ///     PluginDescription
        /// </summary>
        private static string DESCRIPTION = "EvroNor Plates Plugin";

        /// <summary>
        ///     Plugin ID
        /// </summary>
        private static string PLUGINID = "1";

        /// <summary>
        ///     Plugin version
        /// </summary>
        private static string VERSION = "1.0";

        /// <summary>
        ///     Plugin key
        /// </summary>
        private static string PLUGINKEY = "PelrarixDll-PluginKey";

        private readonly IContainer _container;

        private readonly IPelrarixPluginConfiguration _pluginConfiguration;

        private readonly IPelrarixPluginModel _model;

        private readonly IEventAggregator _eventAggregator;

        private readonly Logger _logger = PelrarixLogger.GetLogger(typeof(PelrarixPlugin));

        private void RegisterService<T>(IHost host)
            where T : class

        {
            var service = ServiceProviderUtil.GetService<T>((IServiceProvider)host);
            if (service == null)
            {
                host.ReportFatalError(
                    "Error starting EvroNor Plates plugin",
                    $"{typeof(T)} is not a supported interface");
            }

            _container.Register(service);
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="PelrarixPlugin" /> class.
        /// </summary>
        /// <param name="host">VxOC host instance</param>
        /// <exception cref="ApplicationException">If host is null</exception>
        public PelrarixPlugin(IHost host)
        {
            PelrarixLogger.Register(new StartupContext(Array.Empty<string>()), "vxplatesplugin", appendDate: false);
            _container = PelcoContainerBuilder.Build(new StartupContext(Array.Empty<string>()));
            _container.Register(host);

            // Load the configuration section
            _container.Resolve<ILogService>().Reconfigure();

            if (host == null)
            {
                _logger.Fatal("IHost is NULL");
                throw new ApplicationException("IHost was NULL on plugin launch");
            }
            RegisterService<IOCCHost1>(host);
            RegisterService<IOCCHostOverlay>(host);
            RegisterService<IOCCHostPlaybackController>(host);


            // We need the SDK classes now available to support the rest of the class
            _pluginConfiguration = _container.Resolve<IPelrarixPluginConfiguration>();
            _model = _container.Resolve<IPelrarixPluginModel>();
            _eventAggregator = _container.Resolve<IEventAggregator>();
        }

        #region Properties

        /// <summary>
        ///     Gets description
        /// </summary>
        public override string Description => DESCRIPTION;

        /// <summary>
        ///     Gets a value indicating whether is overlay
        /// </summary>
        public override bool IsOverlay => true;

        /// <summary>
        ///     Gets Name
        /// </summary>
        public override string Name => DESCRIPTION;

        /// <summary>
        ///     Gets PluginID
        /// </summary>
        public override string PluginID => PLUGINID;

        /// <summary>
        ///     Gets version
        /// </summary>
        public override string Version => VERSION;

        #endregion

        /// <summary>
        ///     Gets plugin key
        /// </summary>
        /// <returns>String</returns>
        public override string GetPluginKey()
        {
            return PLUGINKEY;
        }

        /// <summary>
        ///     Closes host and shut down
        /// </summary>
        public override void Shutdown()
        {
            _container.Resolve<IHost>()?.RequestClose();
        }

        /// <summary>
        ///     Getting the control the framework element
        /// </summary>
        /// <returns>FrameWorkElement instance</returns>
        public override FrameworkElement CreateControl()
        {
            var overlayHost = _container.Resolve<IOCCHostOverlay>();
            var host = _container.Resolve<IOCCHost1>();
            overlayHost.RegisterForVideoCellNotifications(true);
            host.RegisterForOnScreenNotifications(true);

            return _container.Resolve<IPelrarixControl>() as FrameworkElement;
        }

        /// <summary>
        ///     Notification of the thumbnail preference
        /// </summary>
        /// <param name="show">Whether thumbnails are shown</param>
        public void OnThumbnailPreferenceNotification(bool show)
        {
            _logger.Info("OnThumbnailPreferenceNotification");
        }

        /// <summary>
        ///     Notification when camera is on screen.
        /// </summary>
        /// <param name="cameraId">Id of the camera</param>
        /// <param name="onScreen">True if the camera is on screen</param>
        public void OnCameraOnScreeen(string cameraId, bool onScreen)
        {
            _logger.Info("On camera On Screeen:" + cameraId + ", " + onScreen);
            if (onScreen == false)
            {
                _model.SetCurrentCamera(string.Empty);
            }
            else
            {
                _model.SetCurrentCamera(cameraId);
            }
        }

        #region IPluginBase members

        /// <summary>
        ///     Get the state of the plugin which is the state of the control
        /// </summary>
        /// <returns>Plugin specific state</returns>
        public string GetPluginState()
        {
            return "My state";
        }

        /// <summary>
        ///     Sets the state of the plugin.  The state will be visible in the User Role manager as a configuration option
        ///     that was pushed to the plugin
        /// </summary>
        /// <param name="pluginState">This the plugin state on the control i.e. the zoom level</param>
        public void SetPluginState(string pluginState)
        {
        }

        /// <summary>
        /// Login
        /// </summary>
        /// <param name="credentials">login credentials</param>
        public void Login(string credentials)
        {
            try
            {
                _logger.Info("Login with local credentials");
                var login = Json.Deserialize<LoginCredentials>(credentials);
                _pluginConfiguration.LoginCredentials = login;
            }
            catch (Exception e)
            {
                _pluginConfiguration.LoginCredentials = null;
                _logger.Error(e, "Error deserializing credentials");
            }
        }

        /// <summary>
        /// Logout
        /// </summary>
        public void Logout()
        {
            _logger.Info("On logout");
        }

        #endregion

        #region IOCCPluginPlaybackNotifications members

        /// <summary>
        ///     Notification when a video is removed.
        /// </summary>
        public void OnVideoRemoved()
        {
            _logger.Info("On video removed");
        }

        /// <summary>
        ///     Notification when video begins playing.
        /// </summary>
        /// <param name="state">Details about the current playing state</param>
        public void OnNewVideoSourcePlaying(PlayingState state)
        {
            _logger.Info("On video playing");
        }

        /// <summary>
        ///     Notification when the video is paused
        /// </summary>
        public void OnVideoPaused()
        {
            _logger.Info("On video paused");
        }

        /// <summary>
        ///     Notification video under normal playback or at speed playback.
        ///     This is useful to know when video came out live, well soon as it knows because it only knows
        ///     whether it was requested a live feed or if the user advanced to the end of recorded video.
        ///     In any case during live playback the time will be adjusted dynamically
        /// </summary>
        /// <param name="isLive">Whether the video is live or not</param>
        /// <param name="anchorTime">Time where video should be pinned too</param>
        /// <param name="initiationTime">
        ///     The actual wall clock time of the underlying video.  If event time is 11:31 and the IFrame
        ///     retained by the streaming server is at 11:30, this property will be 11:31. Useful when fast forwarding through
        ///     regions of no
        ///     meaning so that user can return to a region of interest without frantic searching.
        /// </param>
        /// <param name="speed">Speed of the video</param>
        public void OnPlayUpdate(bool isLive, DateTime? anchorTime, DateTime? initiationTime, double speed)
        {
            _logger.Info("On video play update");
        }

        /// <summary>
        ///     Notification that a camera exists or no longer exists on screen.
        /// </summary>
        /// <param name="cameraId">Id of the camera</param>
        /// <param name="onScreen">Whether it is visible on screen</param>
        public void OnCameraOnScreen(string cameraId, bool onScreen)
        {
            _logger.Info($"On Camera On Screen {cameraId} {onScreen}");
        }

        /// <summary>
        ///     Notification when play of an event changes (does not include frame by frame advances).
        /// </summary>
        /// <param name="dataSourceId">The datasource</param>
        /// <param name="number">The number of the event</param>
        /// <param name="live">Whether it is live or not</param>
        /// <param name="playing">whether it is playing</param>
        /// <param name="utcTime">The Utc Time</param>
        public void OnVideoPlayPause(string dataSourceId, string number, bool live, bool playing, DateTime utcTime)
        {
            _logger.Info("PlayPause: " + dataSourceId + " - " + number + " - " + live + " - " + playing + " - " + utcTime);
        }

        /// <summary>
        ///     Notification of Video Timer
        ///     So if you are playing back an event from 09:17 to 09:18, then under normal frequency assuming that the event
        ///     isn't completed before 09:18, this callback will be called every second from say 09:17:30 and then on to 09:18:29
        /// </summary>
        /// <param name="utcTime">Utc time of the video</param>
        public void OnVideoTimer(DateTime utcTime)
        {
        }

        #endregion

        public bool RequiresCredentials => true;
    }
}
