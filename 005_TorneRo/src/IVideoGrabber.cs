/*
 * Contract for a disposable video source that loads, plays, pauses and hands out frames.
 */
using System;

namespace TorneRo
{
    public interface IVideoGrabber : IDisposable
    {
        Int32 Fps { get; }
        Boolean GetLastFrame(ref VideoFrame other);


        Boolean Load(VideoSourceData sourceData);
        void Play();
        void Pause();
    }
}
