// Stand-in for System.Device.Location (System.Device.dll), missing from Mono: a GPS device whose fix is given in
// the environment variable GPS_FIX as "latitude,longitude" (degrees, invariant culture). Started with the setting,
// the watcher is Ready with that fix and reports it once through PositionChanged; without it there is no fix (NoData).
// Only the members that 012, 022 and 023 call, with the reference assembly's signatures and enum values.
using System;
using System.Globalization;
using System.Reflection;

[assembly: AssemblyVersion("4.0.0.0")]

namespace System.Device.Location
{
    public enum GeoPositionAccuracy
    {
        High = 1
    }

    public enum GeoPositionStatus
    {
        Ready = 0,
        NoData = 2,
        Disabled = 3
    }

    public enum GeoPositionPermission
    {
        Granted = 1,
        Denied = 2
    }

    public class GeoCoordinate
    {
        internal GeoCoordinate(double latitude, double longitude)
        {
            Latitude = latitude;
            Longitude = longitude;
        }

        public double Latitude { get; private set; }
        public double Longitude { get; private set; }
        public double Altitude { get; private set; }
        public double Speed { get; private set; }
        public double Course { get; private set; }

        public bool IsUnknown
        {
            get { return double.IsNaN(Latitude) || double.IsNaN(Longitude); }
        }
    }

    public class GeoPosition<T>
    {
        internal GeoPosition(DateTimeOffset timestamp, T position)
        {
            Timestamp = timestamp;
            Location = position;
        }

        public T Location { get; private set; }
        public DateTimeOffset Timestamp { get; private set; }
    }

    public class GeoPositionChangedEventArgs<T> : EventArgs
    {
        internal GeoPositionChangedEventArgs(GeoPosition<T> position)
        {
            Position = position;
        }

        public GeoPosition<T> Position { get; private set; }
    }

    public class GeoCoordinateWatcher : IDisposable
    {
        public GeoCoordinateWatcher(GeoPositionAccuracy desiredAccuracy)
        {
            Status = GeoPositionStatus.Disabled;
            Position = new GeoPosition<GeoCoordinate>(DateTimeOffset.MinValue, new GeoCoordinate(double.NaN, double.NaN));
        }

        public event EventHandler<GeoPositionChangedEventArgs<GeoCoordinate>> PositionChanged;

        public GeoPositionPermission Permission
        {
            get { return GeoPositionPermission.Granted; }
        }

        public GeoPositionStatus Status { get; private set; }
        public GeoPosition<GeoCoordinate> Position { get; private set; }

        public void Start()
        {
            var fix = Environment.GetEnvironmentVariable("GPS_FIX");
            if (string.IsNullOrWhiteSpace(fix))
            {
                Status = GeoPositionStatus.NoData;
                return;
            }
            var degrees = fix.Split(',');
            Position = new GeoPosition<GeoCoordinate>(DateTimeOffset.Now, new GeoCoordinate(
                double.Parse(degrees[0], CultureInfo.InvariantCulture), double.Parse(degrees[1], CultureInfo.InvariantCulture)));
            Status = GeoPositionStatus.Ready;
            PositionChanged?.Invoke(this, new GeoPositionChangedEventArgs<GeoCoordinate>(Position));
        }

        public void Stop()
        {
            Status = GeoPositionStatus.Disabled;
        }

        public void Dispose()
        {
            Stop();
        }
    }
}
