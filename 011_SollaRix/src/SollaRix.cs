/*
 * Builds and runs a DirectShow graph that feeds video from a media file, a saved .grf graph or a
 * camera filter into a sample grabber, and keeps the newest frame for callers.
 * Load(VideoSourceData) picks the path by data type. Each path ends by wrapping the sample grabber
 * in a ZalvinorGrabber whose OnNewFrame event calls ProcessNewFrame. ProcessNewFrame throttles
 * frames to a rate, unpads RGB24 rows, updates Fps and stores the frame in _lastFrame under
 * _locker; GetLastFrame reads it under the same lock. Load comes before Play or Pause, and Dispose
 * or the finalizer stops and releases the graph.
 */
using NLog;
using System;
using System.Diagnostics;
using System.Runtime.InteropServices;
using DirectShowLib;
using DirectShowLib.Utils;
using TorneRo;
using SollaRix.VideoData;

namespace SollaRix
{
    public class SollaRix : IVideoGrabber, IDisposable
    {
        #region constants

        /// <summary>
        /// These are the class ids the constructor checks; all three must be registered, or
        /// construction fails before any graph object exists. LoadFromGraph also searches a loaded
        /// graph for the first one.
        /// </summary>
        private static readonly Guid SampleGrabberGuid = new Guid("{C1F400A0-3F08-11D3-9F0B-006008039E37}");
        private static readonly Guid NullRendererGuid = new Guid("{C1F400A4-3F08-11D3-9F0B-006008039E37}");
        private static readonly Guid VideoFileSourceGuid = new Guid("{E436EBB5-524F-11CE-9F53-0020AF0BA770}");

        #endregion

        #region private fields

        private IFilterGraph2 _filterGraph;
        private IMediaControl _mediaCtrl;
        private ZalvinorGrabber _zalvinorGrabber;
        /// <summary>
        /// These two fields count accepted frames and mark the wall-clock millisecond start of the
        /// current Fps window, which is PERIOD_CALCULATE_FPS ms long.
        /// </summary>
        private int _fpsNumFrames;
        private long _t0Fps;
        private const int PERIOD_CALCULATE_FPS=5000;

        private readonly VideoFrame _lastFrame= new VideoFrame();
        private readonly object _locker = new object();

        /// <summary>
        /// This is the rate cap, in frames per second, for ProcessNewFrame. A camera Load replaces
        /// it with the fps argument and falls back to 100 when that is zero or negative; file and
        /// graph loads leave it as it is.
        /// </summary>
        private long _maxFrameRate=100;
        /// <summary>
        /// This is the latency-meter time, in ms, before which arriving frames are dropped.
        /// </summary>
        private double _nextFrameTime;

        private readonly Logger _logger;

        /// <summary>
        /// The meter starts on the first frame and serves only as a monotonic clock for the
        /// throttle.
        /// </summary>
        readonly Stopwatch _latencyMeter = new Stopwatch();

        #endregion

        #region constructor

        /// <summary>
        /// Used to setup the directshow graph
        /// </summary>
        public SollaRix()
        {
            // On any failure, Dispose releases whatever was already created before the exception
            // is rethrown.
            try
            {
                if (!FilterGraphTools.IsThisComObjectInstalled(SampleGrabberGuid) || !FilterGraphTools.IsThisComObjectInstalled(NullRendererGuid) || !FilterGraphTools.IsThisComObjectInstalled(VideoFileSourceGuid))
                {
                    throw new Exception("SampleGrabber is not installed in this system. Please ensure that qedit.dll is available");
                }

                // Create the FilterGraph
                _filterGraph = new FilterGraph() as IFilterGraph2;
                _mediaCtrl = _filterGraph as IMediaControl;
                _logger=LogManager.GetLogger(GetType().Name);
            }
            catch
            {
                // Call para liberar recursos
                Dispose();
                // Rethrow exception
                throw;
            }
        }

        #endregion

        #region overrided methods

        public void Dispose()
        {
            // Free COM objects created, etc.
            CloseInterfaces();
        }

        /// <summary>
        /// The finalizer runs the same cleanup when Dispose was not called. Dispose does not
        /// suppress finalization, so CloseInterfaces can run twice; each step checks its field for
        /// null, so the second pass only calls GC.Collect.
        /// </summary>
        ~SollaRix()
        {
            CloseInterfaces();
        }

        #endregion
        #region private methods

        /// <summary>
        /// Clean up all COM objects created for the sample grabber
        /// </summary>
        private void CloseInterfaces()
        {
            // Stop previous frame grabbing
            try
            {
                // The graph is stopped before the grabber and graph are released. A failure to
                // stop is logged, and cleanup carries on.
                _mediaCtrl?.Stop();
                _mediaCtrl = null;
            }
            catch (Exception e)
            {
                _logger.Error(e,"Error shutting down video");
            }

            // Disposing the grabber clears its OnNewFrame subscribers, so a later sample no longer
            // reaches ProcessNewFrame.
            _zalvinorGrabber?.Dispose();
            _zalvinorGrabber = null;

            // Release COM objects

            if (_filterGraph != null)
            {
                // This drops this object's reference to the graph. The load methods already
                // released their own references to the filters they added.
                if (Marshal.IsComObject(_filterGraph)) Marshal.ReleaseComObject(_filterGraph);
                _filterGraph = null;
            }

            // Clean garbage
            GC.Collect();
        }

        /// <summary>
        /// Add two filters to the Graph,one for the videofile and one for the sample grabber
        /// </summary>
        /// <param name="fileName"></param>
        /// <returns></returns>
        private bool LoadVideoFile(string fileName)
        {
            // AddSourceFilter chooses and adds a source filter for the file, and
            // BuildInternalGraph then asks for RGB24. A failing HRESULT throws, so the method
            // either throws or returns true. The local reference is released in finally because
            // the graph keeps its own.
            IBaseFilter sourceBase = null;

            try
            {
                DsError.ThrowExceptionForHR(_filterGraph.AddSourceFilter(fileName, "SourceFilter", out sourceBase));
                BuildInternalGraph(sourceBase, MediaSubType.RGB24);
            }
            finally
            {
                if (sourceBase != null && Marshal.IsComObject(sourceBase))
                {
                    Marshal.ReleaseComObject(sourceBase);
                }
            }
            return true;
        }

        /// <summary>
        /// Adds a videosource and a null renderer to the graph
        /// </summary>
        /// <param name="captureFilter"></param>
        /// <param name="subtype"></param>
        private void BuildInternalGraph(IBaseFilter captureFilter, Guid subtype)
        {
            // Wires output pin 0 of the source to the sample grabber and then to a null renderer,
            // so frames pass through the grabber without being displayed.
            var graphBuilder= (IGraphBuilder)_filterGraph;

            ISampleGrabber sampleGrabber = null;
            IBaseFilter nullRendererBase = null;
            try
            {
                sampleGrabber = new SampleGrabber() as ISampleGrabber;
                var samplegGrabberFilter = sampleGrabber as IBaseFilter;

                // The subtype is set before anything is connected to the grabber, so the source
                // connection must produce it: RGB24 for files, or the source's SubType for
                // cameras.
                SetMediaType(sampleGrabber, subtype);

                DsError.ThrowExceptionForHR(_filterGraph.AddFilter(samplegGrabberFilter, "SampleGrabber"));

                // Only the first output pin of the source is used; a source with none throws here.
                var outputPin = DsFindPin.ByDirection(captureFilter, PinDirection.Output, 0);
                if (outputPin == null)
                {
                    throw new Exception("Can't get output pin for source filter");
                }

                var samplegGrabberPin = DsFindPin.ByDirection(samplegGrabberFilter, PinDirection.Input, 0);
                if (samplegGrabberPin == null)
                {
                    throw new Exception("Can't get input pin for sample grabber");
                }

                // The final true asks for intelligent connect, so the graph may insert filters in
                // between, such as a decoder between a compressed source and an RGB24 grabber.
                FilterGraphTools.ConnectFilters(graphBuilder, outputPin, samplegGrabberPin, true);

                nullRendererBase = new NullRenderer() as IBaseFilter;

                DsError.ThrowExceptionForHR(_filterGraph.AddFilter(nullRendererBase, "NullRenderer"));

                // The null renderer gives the grabber's output a sink, so the graph can run
                // without displaying video.
                outputPin = DsFindPin.ByDirection(samplegGrabberFilter, PinDirection.Output, 0);
                var nullRendererPin = DsFindPin.ByDirection(nullRendererBase, PinDirection.Input, 0);

                FilterGraphTools.ConnectFilters(graphBuilder, outputPin, nullRendererPin, true);
                // The grabber is created only after both connections exist, because it reads the
                // connected media type from the sample grabber.
                _zalvinorGrabber = new ZalvinorGrabber(sampleGrabber);
                _zalvinorGrabber.OnNewFrame+= ProcessNewFrame;

            }
            finally
            {
                // Local references are released whether wiring succeeded or not; the added filters
                // stay alive through the graph's own references.
                if (sampleGrabber != null && Marshal.IsComObject(sampleGrabber))
                    Marshal.ReleaseComObject(sampleGrabber);
                if (nullRendererBase != null && Marshal.IsComObject(nullRendererBase))
                    Marshal.ReleaseComObject(nullRendererBase);
            }
        }

        /// <summary>
        /// Set the media type of the SampleGrabber. Must be called after the Sample grabber has been added to the filtergraph
        /// </summary>
        /// <param name="sampleGrabber"></param>
        /// <param name="subtype"></param>
        private static void SetMediaType(ISampleGrabber sampleGrabber,Guid subtype)
        {
            // Only major type, subtype and format type are set, so width, height and the format
            // block are left for the connection to settle.
            var mediaType = new AMMediaType
            {
                majorType = MediaType.Video,
                subType = subtype,
                formatType = FormatType.VideoInfo
            };

            // The media type is freed before the HRESULT is checked, so it is freed even when
            // SetMediaType fails.
            var hr = sampleGrabber.SetMediaType(mediaType);
            DsUtils.FreeAMMediaType(mediaType);
            DsError.ThrowExceptionForHR(hr);
        }

        /// <summary>
        /// Load a capturedevice. Add the devicefilter and the samplegrabber to the graph.
        /// </summary>
        /// <param name="type"></param>
        /// <param name="protocol"></param>
        /// <param name="user"></param>
        /// <param name="pass"></param>
        /// <param name="address"></param>
        /// <param name="port"></param>
        /// <param name="width"></param>
        /// <param name="height"></param>
        /// <param name="fps"></param>
        /// <param name="forceBn"></param>
        /// <param name="timeout"></param>
        /// <param name="optional"></param>
        /// <returns></returns>
        public bool Load(EnumSourceType type, EnumStreamProtocol protocol, string user, string pass, string address, int port, 
            int width, int height, int fps, bool forceBn, int timeout, string optional)
        {
            // An unknown type and protocol pair, or a source whose filter class is not registered,
            // throws before anything is added to the graph.
            var source = ClsFactoryCam.CrearCamara(type, protocol);
            if (source == null)
            {
                throw new Exception($"Unknown camera {type.ToString()} with protocol {protocol.ToString()}");
            }
            if (!FilterGraphTools.IsThisComObjectInstalled(source.FilterGuid))
            {
                throw new Exception($"Filter for cam {type.ToString()} with protocol {protocol.ToString()} is not installed");
            }


            var graphBuilder = (IGraphBuilder)_filterGraph;
            IBaseFilter zalvinorMjpegFilterBase = null;
            IBaseFilter captureFilterBase = null;
            try
            {
                // The filter is added under the source type's name and handed to the source to
                // configure. The source may return that filter or another one, and the returned
                // filter is where BuildInternalGraph connects from.
                zalvinorMjpegFilterBase = FilterGraphTools.AddFilterFromClsid(graphBuilder, source.FilterGuid, type.ToString());
                if (zalvinorMjpegFilterBase == null) throw new Exception("Filter is NULL");

                //Configure the filter
                captureFilterBase = source.ConfigureSource(graphBuilder, zalvinorMjpegFilterBase, user, pass, address, port, width, height, fps, timeout, optional);
                BuildInternalGraph(captureFilterBase, source.SubType);
                // fps also sets the throttle. The 0 passed for camera-id sources, or any negative
                // value, falls back to 100 per second.
                _maxFrameRate = fps;
                if (_maxFrameRate <= 0)
                {
                    _maxFrameRate = 100;
                }
            }
            finally
            {
                // When the source returned a different filter, both references are released. When
                // it returned the same filter, it is released once, not twice.
                if (captureFilterBase != zalvinorMjpegFilterBase && captureFilterBase != null && Marshal.IsComObject(captureFilterBase))
                    Marshal.ReleaseComObject(captureFilterBase);
                if (zalvinorMjpegFilterBase != null && Marshal.IsComObject(zalvinorMjpegFilterBase))
                    Marshal.ReleaseComObject(zalvinorMjpegFilterBase);
            }
            return true;
        }

        /// <summary>
        /// Load it with a filtergraph file *.grf. Some capture boards don't expose their functionalities via the
        /// directX interface.Some source filters require a series of canned of calls to setup the hardware.We can create the filtergraph in GraphStudio to test it out rather than spending lots of time nailing down the nuances of setting up the device via code
        /// </summary>
        /// <param name="graphName"></param>
        /// <returns></returns>
        public bool LoadFromGraph(string graphName)
        {
            // The .grf file must already contain a sample grabber, which is found by class id and
            // wrapped. No media type is set and no null renderer is added here, so the graph file
            // decides both, and _maxFrameRate is left unchanged.
            var graphBuilder = (IGraphBuilder)_filterGraph;
            ISampleGrabber sampleGrabber = null;
            try
            {
               
                FilterGraphTools.LoadGraphFile(graphBuilder, graphName);
                sampleGrabber = (ISampleGrabber)FilterGraphTools.FindFilterByClsid(graphBuilder, SampleGrabberGuid);
                if (sampleGrabber == null)
                {
                    throw new Exception($"There is no sample grabber in the graph {graphName}");
                }
                _zalvinorGrabber = new ZalvinorGrabber(sampleGrabber);
                _zalvinorGrabber.OnNewFrame += ProcessNewFrame;
            }
            finally
            {
                if (sampleGrabber != null && Marshal.IsComObject(sampleGrabber))
                    Marshal.ReleaseComObject(sampleGrabber);
            }
            return true;
        }

        /// <summary>
        /// Called by the grabber when a new frame is available
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ProcessNewFrame(object sender, EventArgs e)
        {
            // Any exception in this handler is swallowed, so a bad frame is skipped and nothing
            // propagates back into the grabber callback.
            try
            {

                // The meter starts on the first frame, so time 0 is that frame's arrival.
                if (!_latencyMeter.IsRunning)
                {
                    _latencyMeter.Start();
                }

                // Frame n may pass from n/fps ms on; a late frame moves the schedule, at most one period back
                var now = _latencyMeter.Elapsed.TotalMilliseconds;
                if (now < _nextFrameTime)
                {
                    return;
                }
                // Example at 10 fps, a 100 ms period: a frame at 0 sets max(0,-100)+100 = 100. A
                // frame at 150 sets max(100,50)+100 = 200. A frame at 420 sets max(200,320)+100 =
                // 420, so a long gap lets through one frame, not a burst.
                _nextFrameTime = Math.Max(_nextFrameTime, now - 1000.0 / _maxFrameRate) + 1000.0 / _maxFrameRate;

                //get Time in nanoseconds
                var sw = _zalvinorGrabber.GetCurrentFrame(out var time);

                // A null buffer means the grabber's copy failed; the frame is dropped after the
                // throttle has already moved on.
                if (sw == null)return;
                
                // DateTime ticks are 100 ns, so dividing by 10000 gives wall-clock milliseconds,
                // used for the frame stamp and the Fps window.
                var nowInMilliseconds = DateTime.Now.Ticks/10000;

                // Width and height come from the header read when the grabber was connected, not
                // from each sample.
                var b = _zalvinorGrabber.VideoHeader.BmiHeader;

                // DirectShow pads RGB24 rows to 4 bytes; a frame holds Width*3 bytes a row
                var stride = (b.Width * 3 + 3) & ~3;
                // Example: width 638 has 1914 data bytes a row and a stride of (1914+3)&~3 = 1916,
                // so each row is copied 1914 bytes at a time into a packed array. Width 640 has a
                // stride of 1920, equal to 640*3, so the buffer is kept as it is.
                if (_zalvinorGrabber.Subtype == MediaSubType.RGB24 && stride != b.Width * 3)
                {
                    var packed = new byte[b.Width * 3 * b.Height];
                    for (var y = 0; y < b.Height; y++) Buffer.BlockCopy(sw, y * stride, packed, y * b.Width * 3, b.Width * 3);
                    sw = packed;
                }
            
                _fpsNumFrames++;
                // Once more than 5000 ms have passed since _t0Fps, Fps becomes count*1000/5000 in
                // integer math, so 52 frames give 10. _t0Fps starts at 0, so the first frame
                // closes a window at once and sets Fps to 0.
                if ((nowInMilliseconds - _t0Fps) > PERIOD_CALCULATE_FPS)
                {
                    Fps = ((1000*_fpsNumFrames)/PERIOD_CALCULATE_FPS);
                    _fpsNumFrames = 0;
                    _t0Fps = nowInMilliseconds;
                }

                lock(_locker)
                {
                    // The frame is written under the lock shared with GetLastFrame, so a reader
                    // does not see a partly set frame.
                    _lastFrame?.SetInfo(sw, b.Width, b.Height, nowInMilliseconds, true, time, _zalvinorGrabber.Subtype, false);
                }
            }
            catch
            {
            }

        }
        #endregion

        #region interface IVideoGrabber implementation
        public int Fps { get; private set; }

        /// <summary>
        /// The stored frame is handed to other through Transfer. When no valid frame is stored,
        /// other is marked invalid, and the result is other.IsValid.
        /// </summary>
        public bool GetLastFrame(ref VideoFrame other)
        {
            lock (_locker)
            {
                if (_lastFrame.IsValid)
                {
                    _lastFrame.Transfer(other);
                }else{
                    other.IsValid = false;
                }
                return other.IsValid;
            }
        }


        /// <summary>
        /// Does nothing once the graph has been released; otherwise it runs the graph, logs the
        /// HRESULT and throws if it is a failure.
        /// </summary>
        public void Play()
        {
            if(_mediaCtrl==null)return;
            _logger.Info("Playing video feed");
            _logger.Info("Run graph");
            var n = _mediaCtrl.Run();
            _logger.Info("-Run graph: {}", n);
            DsError.ThrowExceptionForHR(n);
        }

        public void Pause()
        {
            if (_mediaCtrl == null) return;
            var n= _mediaCtrl.Pause();
            DsError.ThrowExceptionForHR(n);

        }

        /// <summary>
        /// Loads the passed in SourceData
        /// </summary>
        /// <param name="sourceData"></param>
        public bool Load(VideoSourceData sourceData)
        {
            // A file name ending in .grf, in any letter case, loads a saved graph; any other name
            // is opened as a media file. A null file name or an unhandled data type returns false
            // without touching the graph.
            if (sourceData is VideoFileData fileData)
            {
                var filename = fileData.Filename;
                if (filename != null)
                    if (filename.EndsWith(".grf", StringComparison.InvariantCultureIgnoreCase))
                        //Pelicula tipo Filtergraph
                        return LoadFromGraph(filename);
                    else
                        return LoadVideoFile(filename);
            }
            else if (sourceData is CameraBaslerAceData aceData)
            {
                // Camera-id sources pass only their id, through optional, with fixed values: port
                // 80, 640x480, fps 0 so the throttle uses 100, and a 1000 ms timeout.
                return Load(sourceData.StreamType, EnumStreamProtocol.OTHER, string.Empty, string.Empty,
                    string.Empty, 80, 640, 480, 0, false, 1000, aceData.CameraId);
            }
            else if (sourceData is CameraUEyeData ueYeData)
            {
                return Load(sourceData.StreamType, EnumStreamProtocol.OTHER, string.Empty, string.Empty,
                    string.Empty, 80, 640, 480, 0, false, 1000, ueYeData.CameraId);
            }
            else if (sourceData is CameraIPData ipData)
            {
                var strOptional = "";
                // A negative CodecChannel sends an empty optional string; 0 or more is sent as its
                // decimal text, so 2 gives "2".
                if (ipData.CodecChannel >= 0)
                {
                    strOptional = $"{ipData.CodecChannel}";
                }
                return Load(ipData.StreamType, ipData.StreamProtocol, ipData.User, ipData.Password, 
                    ipData.IP, ipData.Port, ipData.ResolutionWidth, ipData.ResolutionHeight, ipData.FPS, false, ipData.Timeout, strOptional);
            }
            return false;
        }

        #endregion
    }
}
