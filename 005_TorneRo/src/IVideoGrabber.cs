using System;

namespace TorneRo
{
    public interface IVideoGrabber : IDisposable
    {
        Int32 Fps { get; }
        void GetLastFrame(ref VideoFrame other);


        Boolean Load(VideoSourceData sourceData);
        void Play();
        void Pause();
    }
}
