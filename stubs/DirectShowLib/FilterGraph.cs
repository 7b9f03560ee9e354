// Stand-in for DirectShow's filter graph (see DirectShowLib.cs): filters made by class id, pins that
// agree on a format when connected, and a graph that runs its source filters, each on its own thread.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;

namespace DirectShowLib
{
    internal class Format
    {
        public Guid SubType;
        public int Width;
        public int Height;
    }

    internal class Pin : IPin
    {
        public Filter Owner;
        public PinDirection Direction;
        public Pin Connected;
        public Format Format;
    }

    public abstract class Filter : IBaseFilter
    {
        internal readonly Guid ClassId;
        internal readonly List<Pin> Pins = new List<Pin>();
        internal FilterGraph Graph;

        internal Filter(Guid classId, params PinDirection[] pins)
        {
            ClassId = classId;
            foreach (var direction in pins) Pins.Add(new Pin { Owner = this, Direction = direction });
        }

        // The format the output pin gives; a transform filter passes on the format of its input.
        internal virtual Format OutputFormat() => Pins[0].Format;

        internal virtual void Accept(Format format) { }

        // A sample reaching this filter; a transform filter hands it to the filter downstream.
        internal virtual void Receive(byte[] buffer, int length, double time)
        {
            Pins.FirstOrDefault(p => p.Direction == PinDirection.Output)?.Connected?.Owner.Receive(buffer, length, time);
        }

        internal virtual void Run() { }
        internal virtual void Stop() { }
    }

    // A source filter streams on its own thread from Run to Stop, delivering while the graph runs.
    internal abstract class SourceFilter : Filter
    {
        private Thread _thread;
        protected readonly ManualResetEvent StopSignal = new ManualResetEvent(false);

        protected SourceFilter(Guid classId) : base(classId, PinDirection.Output) { }

        protected abstract void Stream();
        protected virtual void Abort() { }

        internal override void Run()
        {
            if (_thread != null) return;
            StopSignal.Reset();
            _thread = new Thread(Stream) { IsBackground = true };
            _thread.Start();
        }

        internal override void Stop()
        {
            StopSignal.Set();
            Abort();
            _thread?.Join();
            _thread = null;
        }

        protected bool Stopping => StopSignal.WaitOne(0);

        protected static bool ReadFully(Stream stream, byte[] buffer)
        {
            for (int read = 0, n; read < buffer.Length; read += n)
                if ((n = stream.Read(buffer, read, buffer.Length - read)) == 0) return false;
            return true;
        }

        protected void Deliver(byte[] buffer, int length, double time)
        {
            if (Graph.Running) Pins[0].Connected?.Owner.Receive(buffer, length, time);
        }
    }

    public class FilterGraph : IFilterGraph2, IMediaControl
    {
        internal readonly List<Filter> Filters = new List<Filter>();
        internal readonly Stopwatch Clock = new Stopwatch();
        internal volatile bool Running;

        public int AddFilter(IBaseFilter pFilter, string pName)
        {
            var filter = (Filter)pFilter;
            filter.Graph = this;
            Filters.Add(filter);
            return 0;
        }

        public int AddSourceFilter(string lpcwstrFileName, string lpcwstrFilterName, out IBaseFilter ppFilter)
        {
            ppFilter = null;
            if (!File.Exists(lpcwstrFileName)) return unchecked((int)0x80070002);
            ppFilter = new FileSource { FileName = lpcwstrFileName };
            return AddFilter(ppFilter, lpcwstrFilterName);
        }

        public int Run()
        {
            Clock.Start();
            Running = true;
            Filters.ForEach(f => f.Run());
            return 0;
        }

        public int Pause()
        {
            Running = false;
            Clock.Stop();
            return 0;
        }

        public int Stop()
        {
            Running = false;
            Filters.ForEach(f => f.Stop());
            Clock.Reset();
            return 0;
        }
    }

    public class SampleGrabber : Filter, ISampleGrabber
    {
        internal static readonly Guid Clsid = new Guid("C1F400A0-3F08-11D3-9F0B-006008039E37");
        private Guid _subType = Guid.Empty;
        private ISampleGrabberCB _callback;

        public SampleGrabber() : base(Clsid, PinDirection.Input, PinDirection.Output) { }

        public int SetMediaType(AMMediaType pmt)
        {
            _subType = pmt.subType;
            return 0;
        }

        internal override void Accept(Format format)
        {
            if (_subType != Guid.Empty && format.SubType != _subType)
                throw new COMException("The sample grabber does not accept this media type", unchecked((int)0x8004022A));
        }

        public int GetConnectedMediaType(AMMediaType pmt)
        {
            var format = Pins[0].Format;
            if (format == null) return unchecked((int)0x80040209);
            pmt.majorType = MediaType.Video;
            pmt.subType = format.SubType;
            pmt.formatType = FormatType.VideoInfo;
            pmt.formatPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(typeof(VideoInfoHeader)));
            var header = new VideoInfoHeader { BmiHeader = { Width = format.Width, Height = format.Height } };
            Marshal.StructureToPtr(header, pmt.formatPtr, false);
            return 0;
        }

        // Only the buffer callback (WhichMethodToCallback 1) is served: the frame is pinned for the call.
        public int SetCallback(ISampleGrabberCB pCallback, int WhichMethodToCallback)
        {
            _callback = pCallback;
            return 0;
        }

        internal override void Receive(byte[] buffer, int length, double time)
        {
            var callback = _callback;
            if (callback != null)
            {
                var pinned = GCHandle.Alloc(buffer, GCHandleType.Pinned);
                try { callback.BufferCB(time, pinned.AddrOfPinnedObject(), length); }
                finally { pinned.Free(); }
            }
            base.Receive(buffer, length, time);
        }
    }

    public class NullRenderer : Filter
    {
        internal static readonly Guid Clsid = new Guid("C1F400A4-3F08-11D3-9F0B-006008039E37");

        public NullRenderer() : base(Clsid, PinDirection.Input) { }
    }
}

namespace DirectShowLib.Utils
{
    public static class FilterGraphTools
    {
        // The filters this stand-in can make, by class id.
        private static readonly Dictionary<Guid, Func<Filter>> Registry = new Dictionary<Guid, Func<Filter>>
        {
            { SampleGrabber.Clsid, () => new SampleGrabber() },
            { NullRenderer.Clsid, () => new NullRenderer() },
            { FileSource.Clsid, () => new FileSource() },
            { IPCameraSource.Clsid, () => new IPCameraSource() }
        };

        public static bool IsThisComObjectInstalled(Guid clsid) => Registry.ContainsKey(clsid);

        public static IBaseFilter AddFilterFromClsid(IGraphBuilder graphBuilder, Guid clsid, string name)
        {
            var filter = Registry[clsid]();
            DsError.ThrowExceptionForHR(((IFilterGraph2)graphBuilder).AddFilter(filter, name));
            return filter;
        }

        public static void ConnectFilters(IGraphBuilder graphBuilder, IPin sourcePin, IPin destPin, bool useIntelligentConnect)
        {
            var output = (Pin)sourcePin;
            var input = (Pin)destPin;
            var format = output.Owner.OutputFormat();
            input.Owner.Accept(format);
            output.Format = input.Format = format;
            output.Connected = input;
            input.Connected = output;
        }

        public static IBaseFilter FindFilterByClsid(IGraphBuilder graphBuilder, Guid filterClsid)
        {
            return ((FilterGraph)graphBuilder).Filters.FirstOrDefault(f => f.ClassId == filterClsid);
        }

        // GraphEdit .grf files are OLE structured storage written by DirectShow itself.
        public static void LoadGraphFile(IGraphBuilder graphBuilder, string fileName)
        {
            throw new NotSupportedException($"GraphEdit graph files need DirectShow: {fileName}");
        }
    }
}
