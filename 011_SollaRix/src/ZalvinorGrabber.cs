using System;
using System.Runtime.InteropServices;
using DirectShowLib;

namespace SollaRix
{
    /// <inheritdoc />
    /// <summary>
    /// Wraps the sample grabber allowing us to grab the frames of video from the camera
    /// </summary>
    public class ZalvinorGrabber : ISampleGrabberCB,IDisposable
    {
        #region public properties and fields

        public VideoInfoHeader VideoHeader { get; }

        public Guid Subtype { get; }
        public event EventHandler OnNewFrame;

        #endregion
        #region private fields and properties

        /// <summary>
        /// Stores the buffer info:image data
        /// </summary>
        private byte[] _myImage;

        /// <summary>
        /// Size of the Image buffer
        /// </summary>
        private int _sizeArray;

        private double _sampleTime = double.NaN;

        private readonly object _locker = new object();

        #endregion


        /// <summary>
        /// Wd have to retrive information about the sample grabber format
        /// </summary>
        /// <param name="sampleGrabber"></param>
        public ZalvinorGrabber(ISampleGrabber sampleGrabber)
        {
            _myImage = null;
            _sizeArray = 0;
            var mediaType = new AMMediaType();
            var hr = sampleGrabber.GetConnectedMediaType(mediaType);
            DsError.ThrowExceptionForHR(hr);
            Subtype = mediaType.subType;
            var videoHeader = (VideoInfoHeader)Marshal.PtrToStructure(mediaType.formatPtr, typeof(VideoInfoHeader));
            VideoHeader = videoHeader;
            DsUtils.FreeAMMediaType(mediaType);

            // Turn on the callback
            hr = sampleGrabber.SetCallback(this, 1);
            DsError.ThrowExceptionForHR(hr);
        }

        #region ISampleGrabberCB Members

        /// <inheritdoc />
        /// <summary>
        /// Called when each new Sample arrives
        /// </summary>
        /// <param name="sampleTime">Starting time of the sample,in seconds</param>
        /// <param name="pSample"></param>
        /// <returns></returns>
        int ISampleGrabberCB.SampleCB(double sampleTime, IMediaSample pSample)
        {
            lock (_locker)
            {
                try
                {
                    var len = pSample.GetSize();
                    // Resize our buffer appropiately
                    // Get Buffer from the IMediaSample interface

                    if (len <= 0) return 0;
                    if (_myImage == null || _sizeArray != len)
                    {
                        _myImage = new byte[len];
                        _sizeArray = len;
                    }
                    var buffer = IntPtr.Zero;
                    var hr = pSample.GetPointer(out buffer);
                    DsError.ThrowExceptionForHR(hr);

                    // Copy the buffer from unmanaged memory to managed memory

                    Marshal.Copy(buffer, _myImage, 0, len);
                    _sampleTime = sampleTime;
                    
                    OnNewFrame?.Invoke(this, EventArgs.Empty);

                    
                }
                finally{
                    Marshal.ReleaseComObject(pSample);
                }
            }
            return 0;
        }
        /// <inheritdoc />
        /// <summary>
        ///  Called when each new buffer arrives.
        /// </summary>
        /// <param name="sampleTime">Starting time of the sample,in seconds</param>
        /// <param name="pBuffer"></param>
        /// <param name="bufferLen"></param>
        /// <returns></returns>
        int ISampleGrabberCB.BufferCB(double sampleTime, IntPtr pBuffer, int bufferLen)
        {
            lock (_locker)
            {
                try
                {
                    // Resize our buffer appropiately

                    if (bufferLen <= 0) return 0;
                    if (_myImage == null || _sizeArray != bufferLen)
                    {
                        _myImage = new byte[bufferLen];
                        _sizeArray = bufferLen;
                    }

                    Marshal.Copy(pBuffer, _myImage, 0, bufferLen);
                    _sampleTime = sampleTime;

                    //// Call the new frame callback

                    OnNewFrame?.Invoke(this, EventArgs.Empty);
                }
                catch (Exception e)
                {
                    throw new Exception(e.Message);
                }
            }
            return 0;
        }

        /// <summary>
        /// Get current frame from webcam/camera/DV
        /// </summary>
        /// <param name="time"></param>
        /// <returns></returns>
        public byte[] GetCurrentFrame(out long time)
        {
            var imaBuffer = new byte[_sizeArray];
            lock (_locker)
            {
                try
                {
                    // checks for null
                    _myImage.CopyTo(imaBuffer, 0);
                    time = (long)(_sampleTime * 1e9);
                }
                catch (Exception)
                {
                    imaBuffer = null;
                    time = long.MinValue;
                }
            }
            return imaBuffer;
        }

        public void Dispose()
        {
            //Dispose all event handlers
            OnNewFrame = null;
        }

        #endregion
    }
}
