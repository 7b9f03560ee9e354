// Stand-in for the plug-in host interfaces of the video-management operator client ("OpsCenter"), not served: the
// members that 006 PelrarixOpsCenter implements and calls, for compiling it. The host program that loads the plug-in
// and implements the host interfaces is not rebuilt; ServiceProviderUtil asks the host for a service.
using System;
using System.Windows;

namespace Pelco.Phoenix.PluginHostInterfaces
{
    /// <summary>The host program as the plug-in's constructor gets it; it hands out its services (IOCCHost1, …).</summary>
    public interface IHost : IServiceProvider
    {
        void ReportFatalError(string title, string message);

        void RequestClose();
    }

    /// <summary>A plug-in: the host shows the control it creates.</summary>
    public abstract class PluginBase : MarshalByRefObject
    {
        public abstract string Name { get; }

        public abstract string Description { get; }

        public abstract string Version { get; }

        public abstract string PluginID { get; }

        public abstract bool IsOverlay { get; }

        public abstract string GetPluginKey();

        public abstract void Shutdown();

        public abstract FrameworkElement CreateControl();
    }

    public interface IOCCPlugin1
    {
        bool RequiresCredentials { get; }

        string GetPluginState();

        void SetPluginState(string pluginState);

        /// <summary>The credentials the plug-in stored with IOCCHost1.StoreCredentials.</summary>
        void Login(string credentials);

        void Logout();

        void OnCameraOnScreeen(string cameraId, bool onScreen);

        void OnThumbnailPreferenceNotification(bool show);
    }

    public interface IOCCPluginPlaybackNotifications
    {
        void OnNewVideoSourcePlaying(PlayingState state);

        void OnPlayUpdate(bool isLive, DateTime? anchorTime, DateTime? initiationTime, double speed);

        void OnVideoPaused();

        void OnVideoRemoved();
    }

    public interface IOCCPluginOverlay
    {
        void OnVideoPlayPause(string dataSourceId, string number, bool live, bool playing, DateTime utcTime);

        void OnVideoRemoved();

        void OnVideoTimer(DateTime utcTime);
    }

    public interface IOCCHost1
    {
        void StoreCredentials(string credentials);

        void RegisterForOnScreenNotifications(bool register);
    }

    public interface IOCCHostOverlay
    {
        void RegisterForVideoCellNotifications(bool register);

        void SetOverlayAnchor(AnchorTypes anchor, double percentage, int min, int max);
    }

    public interface IOCCHostPlaybackController
    {
        void Seek(DateTime utcTime);

        void SetOnScreenDataSource(string datasourceId, DateTime? utcStartTime);
    }

    public enum AnchorTypes
    {
        TopLeft,
        BottomLeft
    }

    /// <summary>What the host plays (the plug-in only logs that it plays).</summary>
    public class PlayingState
    {
    }

    public static class ServiceProviderUtil
    {
        public static T GetService<T>(IServiceProvider provider) where T : class
        {
            return provider.GetService(typeof(T)) as T;
        }
    }
}
