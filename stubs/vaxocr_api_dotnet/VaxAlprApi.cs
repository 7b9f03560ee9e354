// Stand-in for vaxocr_api_dotnet, the OCR engine's .NET wrapper (the engine is not to be had here). It holds
// the members that 014 ZenviTec, 016 TeltaTia and 024 DalbeTra call, from three generations of the API, and
// reads plates only in the block code that PlateCode.cs documents; the plate's country is the first country
// the instance was initialized with. An instance is synchronous (a read's plates are fetched with
// get_plate_info) or asynchronous (the 21-argument initialize says which; the 19-argument one makes it
// asynchronous when a results callback has been set, as 014's VaxAlprOper does, and synchronous otherwise, as 014's
// VaxOcr1 reads): there each read plate is counted, and once it has been read the configured
// minimum number of times within the recognition period it is handed to the results callback, from within the
// read that completed it, with that frame's image; the same plate (closer than the different-plates distance)
// is not handed on again within the duplicate timeout (milliseconds in the 19-argument initialize, seconds in
// the 21-argument one). Both kinds filter by character count, character height, confidence, regions of
// interest and, since no direction is measured, the "unknown direction" filter. The licence list holds no
// enabled entity, so the iSpeed plug-in cannot be configured.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace vaxocr_api_dotnet
{
    public class VaxPlateInfo
    {
        public string PlateNumber = "", PlateCountry = "", PlateState = "", PlateCategory = "";
        public double AverageCharsHeight, OcrProcessingTime, PlateConfidence;
        public int[] PlateBoundingBox;
        public double[] PlateCharsConfidence;
        public int PlateNumChars, PlateNumRows, MultiplateRate, RoiID;
    }

    public class VaxAnalytics
    {
        public int VehicleDirection;
        public double VehicleSpeed;
        public string PlateCharactersColor = "", PlateBackgroundColor = "";
    }

    public class VaxImageInfo
    {
        public enum OcrImageFormat
        {
            OCR_IMAGE_RGB8,
            OCR_IMAGE_JPG,
            OCR_IMAGE_GRAY8,
            IMAGE_FORMAT_COLOR = OCR_IMAGE_RGB8,
            IMAGE_FORMAT_JPEG = OCR_IMAGE_JPG,
            OCR_IMAGE_FORMAT_JPG = OCR_IMAGE_JPG,
            IMAGE_FORMAT_GRAY8 = OCR_IMAGE_GRAY8
        }

        public byte[] ImageData;
        public int ImageWidth, ImageHeight, ImageSize;
        public OcrImageFormat ImageFormat;
    }

    public class VaxEventPlateInfo
    {
        public long TimeStamp;
        public VaxPlateInfo PlateInfo;
        public VaxImageInfo ImageInfo;
        public VaxAnalytics AnalyticsInfo;
    }

    public class LicenseStatus
    {
        private readonly int _code;
        private readonly string _description;

        internal LicenseStatus(int code, string description)
        {
            _code = code;
            _description = description;
        }

        public int GetEntityCode() => _code;
        public string GetEntityDescription() => _description;
        /// <summary>1: product, 2: plug-in.</summary>
        public int GetEntityType() => 2;
        /// <summary>0: unavailable, 1: trial, 2: perpetual.</summary>
        public int GetLicenseType() => 0;
        public bool IsEnabled => false;
    }

    public static class VaxOcrApi
    {
        public static LicenseStatus[] license_status => new[]
        {
            new LicenseStatus(102, "Dangerous goods (ADR) plates"),
            new LicenseStatus(108, "iSpeed vehicle speed"),
            new LicenseStatus(115, "GPU processing")
        };

        /// <summary>The RGB pixels of the box (left, top, right, bottom) of a JPEG, RGB or grey image.</summary>
        public static VaxImageInfo util_get_image_region_rgb(VaxImageInfo image, int[] box)
        {
            int w = image.ImageWidth, h = image.ImageHeight;
            byte[] rgb = VaxAlprApi.ToRgb(image, ref w, ref h);
            int left = Math.Max(0, box[0]), top = Math.Max(0, box[1]);
            int width = Math.Min(w, box[2]) - left, height = Math.Min(h, box[3]) - top;
            var region = new byte[3 * width * height];
            for (int y = 0; y < height; y++)
                Array.Copy(rgb, 3 * ((top + y) * w + left), region, 3 * y * width, 3 * width);
            return new VaxImageInfo { ImageData = region, ImageWidth = width, ImageHeight = height, ImageSize = region.Length, ImageFormat = VaxImageInfo.OcrImageFormat.OCR_IMAGE_RGB8 };
        }
    }

    public class VaxAlprApi
    {
        public const int CHINA = 1237;

        public enum enumOperMode
        {
            OCR_OPER_SYNCHRO,
            OCR_OPER_ASYNCHRO,
            OCR_OPER_MODE_ASYNCHRONOUS = OCR_OPER_ASYNCHRO
        }

        public delegate void OnNewPlateDelegate(VaxEventPlateInfo info);

        private sealed class Roi
        {
            public int Id, Kind;
            public Point[] Points;
        }

        private sealed class Occurrence
        {
            public int Count;
            public long First;
            public long? Reported;
        }

        private sealed class Instance
        {
            public bool Asynchronous;
            public OnNewPlateDelegate Callback;
            public string Country = "", State = "";
            public long DuplicateMs;
            public int PlateDistance, MinHeight, MaxHeight, MinConfidence, MinCharConfidence, MinChars, MaxChars;
            public int MinOccurrences = 1, PeriodMs;
            public int Rotation;
            public bool Motion;
            public int MotionThreshold = 1;
            public double MotionPercentage;
            public byte[] Previous;
            public bool ReportUnknownDirection = true;
            public readonly List<Roi> Rois = new List<Roi>();
            public readonly Dictionary<string, Occurrence> Seen = new Dictionary<string, Occurrence>();
            public List<VaxPlateInfo> Plates = new List<VaxPlateInfo>();
            public double ProcessingMs;
        }

        private static readonly VaxAlprApi _engine = new VaxAlprApi();
        private static readonly List<string> _codeNames = new List<string>();
        private readonly Dictionary<int, Instance> _instances = new Dictionary<int, Instance>();
        private int _lastId;
        private OnNewPlateDelegate _callback;

        public static VaxAlprApi GetOcrInstance() => _engine;

        /// <summary>The code of a country or state name: China is CHINA, other names are numbered as first asked.</summary>
        public int get_world_country_state_code(string name)
        {
            if (string.IsNullOrEmpty(name)) return -1;
            if (name.Trim().Equals("China", StringComparison.OrdinalIgnoreCase)) return CHINA;
            lock (_codeNames)
            {
                int index = _codeNames.FindIndex(n => n.Equals(name, StringComparison.OrdinalIgnoreCase));
                if (index < 0) { _codeNames.Add(name); index = _codeNames.Count - 1; }
                return index + 1;
            }
        }

        private static string CodeName(int[] codes, int count)
        {
            if (codes == null || count < 1) return "";
            if (codes[0] == CHINA) return "China";
            lock (_codeNames) return codes[0] > 0 && codes[0] <= _codeNames.Count ? _codeNames[codes[0] - 1] : "";
        }

        /// <summary>Takes the callback that asynchronous instances initialized from now on report to.</summary>
        public void ocr_set_new_plate_results_callback(OnNewPlateDelegate callback) => _callback = callback;

        public int initialize(int[] countries, int num_countries, int[] states, int num_states, int duplicate_timeout_ms,
            int plates_distance, int min_height, int max_height, int min_confidence, int min_char_confidence,
            bool grammar_strict, int min_chars, int max_chars, int max_slope, int background_mode,
            bool read_double_line, int ocr_complexity, int find_plate_depth, int gpu_index)
            => Create(_callback != null, countries, num_countries, states, num_states, duplicate_timeout_ms, plates_distance,
                min_height, max_height, min_confidence, min_char_confidence, min_chars, max_chars);

        public int initialize(enumOperMode mode, int[] countries, int num_countries, int[] states, int num_states,
            int duplicate_timeout_s, int plates_distance, int min_height, int max_height, int min_confidence,
            int min_char_confidence, bool grammar_strict, int min_chars, int max_chars, int max_slope,
            int background_mode, int ocr_complexity, int find_plate_depth, bool option_a, bool option_b, int flags)
            => Create(mode == enumOperMode.OCR_OPER_ASYNCHRO, countries, num_countries, states, num_states,
                1000L * duplicate_timeout_s, plates_distance, min_height, max_height, min_confidence,
                min_char_confidence, min_chars, max_chars);

        private int Create(bool asynchronous, int[] countries, int num_countries, int[] states, int num_states,
            long duplicate_ms, int plates_distance, int min_height, int max_height, int min_confidence,
            int min_char_confidence, int min_chars, int max_chars)
        {
            if (asynchronous && _callback == null) return -1;
            var instance = new Instance
            {
                Asynchronous = asynchronous,
                Callback = asynchronous ? _callback : null,
                Country = CodeName(countries, num_countries),
                State = CodeName(states, num_states),
                DuplicateMs = duplicate_ms,
                PlateDistance = plates_distance,
                MinHeight = min_height,
                MaxHeight = max_height,
                MinConfidence = min_confidence,
                MinCharConfidence = min_char_confidence,
                MinChars = min_chars,
                MaxChars = max_chars
            };
            lock (_instances)
            {
                _instances[++_lastId] = instance;
                return _lastId;
            }
        }

        private Instance Get(int id)
        {
            lock (_instances) return _instances.TryGetValue(id, out var instance) ? instance : null;
        }

        public void shutdown(int id)
        {
            lock (_instances) _instances.Remove(id);
        }

        public void configure_multiplate_reader(int id, int min_occurrences, int max_occurrences, int period_ms, int image_report)
        {
            var instance = Get(id);
            instance.MinOccurrences = Math.Max(1, min_occurrences);
            instance.PeriodMs = period_ms;
        }

        public void add_polygon_roi(int id, int[] coordinates, int num_points, int kind)
            => add_polygon_roi(id, Get(id).Rois.Count + 1, coordinates, num_points, kind);

        /// <summary>Kind 1 includes, 2 excludes. 1 when added, negative when the polygon or kind is not valid.</summary>
        public int add_polygon_roi(int id, int roi_id, int[] coordinates, int num_points, int kind)
        {
            if (num_points < 3 || coordinates == null || coordinates.Length < 2 * num_points || kind < 1 || kind > 2) return -1;
            var points = Enumerable.Range(0, num_points).Select(i => new Point(coordinates[2 * i], coordinates[2 * i + 1])).ToArray();
            Get(id).Rois.Add(new Roi { Id = roi_id, Kind = kind, Points = points });
            return 1;
        }

        /// <summary>-1 removes every region.</summary>
        public void remove_polygon_roi(int id, int roi_id) => Get(id).Rois.RemoveAll(r => roi_id == -1 || r.Id == roi_id);

        /// <summary>From now on a frame is read only when at least threshold % of its pixels changed by more than 32 grey levels.</summary>
        public void set_motion_detection(int id, int block_size, int threshold)
        {
            var instance = Get(id);
            instance.Motion = true;
            instance.MotionThreshold = threshold;
        }

        public void enable_motion_detection(int id, bool enable) => Get(id).Motion = enable;

        public double get_motion_detection_percentage(int id) => Get(id).MotionPercentage;

        public void enable_multiple_countries_balance(int id, bool enable)
        {
        }

        public void ocr_filter_plate_result_by_vehicle_direction(int id, bool moving_away, bool approaching, bool unknown)
            => Get(id).ReportUnknownDirection = unknown;

        /// <summary>0 to 3 quarter turns clockwise, applied to every frame before it is read.</summary>
        public void apply_image_rotation(int id, int rotation) => Get(id).Rotation = rotation & 3;

        /// <summary>The iSpeed plug-in (licence entity 108) is not enabled: always refused.</summary>
        public int ocr_config_ispeed(int id, double p0, double p1, double p2, double[] roi, double[] distance, double[] time)
            => VaxOcrApi.license_status.Any(l => l.GetEntityCode() == 108 && l.IsEnabled) ? 0 : -108;

        public double get_ocr_proc_time(int id) => Get(id).ProcessingMs;

        public int read_plate_gray8(int id, int width, int height, byte[] data, long time_stamp)
            => Read(id, new VaxImageInfo { ImageData = data, ImageWidth = width, ImageHeight = height, ImageSize = width * height, ImageFormat = VaxImageInfo.OcrImageFormat.OCR_IMAGE_GRAY8 }, time_stamp);

        public int read_plate_gray8(int id, int width, int height, byte[] data, long time_stamp, long system_time)
            => read_plate_gray8(id, width, height, data, time_stamp);

        public int read_plate_rgb(int id, int width, int height, byte[] data, long time_stamp)
            => Read(id, new VaxImageInfo { ImageData = data, ImageWidth = width, ImageHeight = height, ImageSize = 3 * width * height, ImageFormat = VaxImageInfo.OcrImageFormat.OCR_IMAGE_RGB8 }, time_stamp);

        public int read_plate_rgb(int id, int width, int height, byte[] data, long time_stamp, long system_time)
            => read_plate_rgb(id, width, height, data, time_stamp);

        public int read_plate_jpeg(int id, byte[] data, long time_stamp)
            => Read(id, new VaxImageInfo { ImageData = data, ImageSize = data.Length, ImageFormat = VaxImageInfo.OcrImageFormat.OCR_IMAGE_JPG }, time_stamp);

        public int read_plate_jpeg(int id, byte[] data, long time_stamp, long system_time)
            => read_plate_jpeg(id, data, time_stamp);

        /// <summary>Fills the index-th plate of the last synchronous read; False past the last one.</summary>
        public bool get_plate_info(int id, int index, ref VaxPlateInfo plate_info, ref VaxAnalytics analytics)
        {
            var plates = Get(id).Plates;
            if (index < 0 || index >= plates.Count) return false;
            plate_info = plates[index];
            analytics = new VaxAnalytics();
            return true;
        }

        // Reads one frame: the number of plates found in it.
        private int Read(int id, VaxImageInfo image, long time_stamp)
        {
            var instance = Get(id);
            if (instance == null) return -1;
            var clock = Stopwatch.StartNew();
            int w = image.ImageWidth, h = image.ImageHeight;
            byte[] grey = image.ImageFormat == VaxImageInfo.OcrImageFormat.OCR_IMAGE_GRAY8 ? image.ImageData : Grey(ToRgb(image, ref w, ref h), w, h);
            image.ImageWidth = w;
            image.ImageHeight = h;
            for (int turn = 0; turn < instance.Rotation; turn++)
                grey = TurnClockwise(grey, ref w, ref h);
            var plates = new List<VaxPlateInfo>();
            if (Moved(instance, grey))
                foreach (var read in PlateCode.Find(grey, w, h))
                {
                    var plate = Plate(instance, read);
                    if (plate != null) plates.Add(plate);
                }
            instance.ProcessingMs = clock.Elapsed.TotalMilliseconds;
            plates.ForEach(p => p.OcrProcessingTime = instance.ProcessingMs);
            if (!instance.Asynchronous)
                instance.Plates = plates;
            else
                foreach (var plate in plates.Where(p => Complete(instance, p, time_stamp)))
                    instance.Callback(new VaxEventPlateInfo { TimeStamp = time_stamp, PlateInfo = plate, ImageInfo = image, AnalyticsInfo = new VaxAnalytics() });
            return plates.Count;
        }

        private static VaxPlateInfo Plate(Instance instance, PlateRead read)
        {
            int roi = 0;
            var centre = new Point((read.Box[0] + read.Box[2]) / 2, (read.Box[1] + read.Box[3]) / 2);
            if (instance.Rois.Any(r => r.Kind == 2 && Inside(r.Points, centre))) return null;
            if (instance.Rois.Any(r => r.Kind == 1))
            {
                var including = instance.Rois.FirstOrDefault(r => r.Kind == 1 && Inside(r.Points, centre));
                if (including == null) return null;
                roi = including.Id;
            }
            if (read.Text.Length < instance.MinChars || read.Text.Length > instance.MaxChars
                || read.CharHeight < instance.MinHeight || read.CharHeight > instance.MaxHeight
                || read.Confidence < instance.MinConfidence || read.CharConfidence.Min() < instance.MinCharConfidence
                || !instance.ReportUnknownDirection)
                return null;
            return new VaxPlateInfo
            {
                PlateNumber = read.Text,
                PlateCountry = instance.Country,
                PlateState = instance.State,
                AverageCharsHeight = read.CharHeight,
                PlateConfidence = read.Confidence,
                PlateBoundingBox = read.Box,
                PlateCharsConfidence = read.CharConfidence,
                PlateNumChars = read.Text.Length,
                PlateNumRows = 1,
                MultiplateRate = 1,
                RoiID = roi
            };
        }

        // Counts an asynchronous read; True when the plate is to be handed on now.
        private static bool Complete(Instance instance, VaxPlateInfo plate, long time_stamp)
        {
            var key = instance.Seen.Keys.FirstOrDefault(k => Distance(k, plate.PlateNumber) < Math.Max(1, instance.PlateDistance));
            if (key == null) instance.Seen[key = plate.PlateNumber] = new Occurrence();
            var seen = instance.Seen[key];
            if (time_stamp - seen.Reported < instance.DuplicateMs) return false;
            if (seen.Count == 0 || time_stamp - seen.First > instance.PeriodMs && instance.PeriodMs > 0)
            {
                seen.Count = 0;
                seen.First = time_stamp;
            }
            plate.MultiplateRate = ++seen.Count;
            if (seen.Count < instance.MinOccurrences) return false;
            seen.Count = 0;
            seen.Reported = time_stamp;
            return true;
        }

        private static bool Moved(Instance instance, byte[] grey)
        {
            var previous = instance.Previous;
            instance.Previous = grey;
            if (previous == null || previous.Length != grey.Length)
                instance.MotionPercentage = 100;
            else
                instance.MotionPercentage = 100.0 * grey.Where((g, i) => Math.Abs(g - previous[i]) > 32).Count() / grey.Length;
            return !instance.Motion || instance.MotionPercentage >= instance.MotionThreshold;
        }

        private static bool Inside(Point[] polygon, Point p)
        {
            bool inside = false;
            for (int i = 0, j = polygon.Length - 1; i < polygon.Length; j = i++)
                if ((polygon[i].Y > p.Y) != (polygon[j].Y > p.Y)
                    && p.X < (polygon[j].X - polygon[i].X) * (p.Y - polygon[i].Y) / (double)(polygon[j].Y - polygon[i].Y) + polygon[i].X)
                    inside = !inside;
            return inside;
        }

        private static int Distance(string s, string t)
        {
            var d = new int[s.Length + 1, t.Length + 1];
            for (int i = 0; i <= s.Length; i++) d[i, 0] = i;
            for (int j = 0; j <= t.Length; j++) d[0, j] = j;
            for (int i = 1; i <= s.Length; i++)
                for (int j = 1; j <= t.Length; j++)
                    d[i, j] = Math.Min(Math.Min(d[i - 1, j] + 1, d[i, j - 1] + 1), d[i - 1, j - 1] + (s[i - 1] == t[j - 1] ? 0 : 1));
            return d[s.Length, t.Length];
        }

        // Packed R, G, B rows, top-down; a JPEG's size is read from the JPEG itself.
        internal static byte[] ToRgb(VaxImageInfo image, ref int w, ref int h)
        {
            if (image.ImageFormat == VaxImageInfo.OcrImageFormat.OCR_IMAGE_RGB8) return image.ImageData;
            if (image.ImageFormat == VaxImageInfo.OcrImageFormat.OCR_IMAGE_GRAY8)
                return Enumerable.Range(0, 3 * w * h).Select(i => image.ImageData[i / 3]).ToArray();
            using (var stream = new MemoryStream(image.ImageData, 0, image.ImageSize > 0 ? image.ImageSize : image.ImageData.Length))
            using (var bitmap = new Bitmap(stream))
            {
                w = bitmap.Width;
                h = bitmap.Height;
                var bits = bitmap.LockBits(new Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);
                var rgb = new byte[3 * w * h];
                var row = new byte[bits.Stride];
                for (int y = 0; y < h; y++)
                {
                    Marshal.Copy(bits.Scan0 + y * bits.Stride, row, 0, bits.Stride);
                    for (int x = 0; x < w; x++)
                    {
                        rgb[3 * (y * w + x)] = row[3 * x + 2];
                        rgb[3 * (y * w + x) + 1] = row[3 * x + 1];
                        rgb[3 * (y * w + x) + 2] = row[3 * x];
                    }
                }
                bitmap.UnlockBits(bits);
                return rgb;
            }
        }

        private static byte[] Grey(byte[] rgb, int w, int h)
        {
            var grey = new byte[w * h];
            for (int i = 0; i < grey.Length; i++)
                grey[i] = (byte)((299 * rgb[3 * i] + 587 * rgb[3 * i + 1] + 114 * rgb[3 * i + 2]) / 1000);
            return grey;
        }

        private static byte[] TurnClockwise(byte[] grey, ref int w, ref int h)
        {
            var turned = new byte[grey.Length];
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w; x++)
                    turned[x * h + (h - 1 - y)] = grey[y * w + x];
            int width = w;
            w = h;
            h = width;
            return turned;
        }
    }
}
