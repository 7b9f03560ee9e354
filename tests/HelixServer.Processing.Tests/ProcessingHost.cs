using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using BeldeNix;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Core.Configuration;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Framework.Tests;
using Pelrarix.Host;
using SyriRen;
using Xunit;

namespace HelixServer.Processing.Tests
{
    /// <summary>
    /// The framework started in this process with the HelixServer and Actuators plug-ins beside the tests, on databases
    /// of its own, the API on a free loopback port, plate images kept in a folder of its own.
    /// </summary>
    public sealed class ProcessingHost : IDisposable
    {
        public const string CoreDb = "pelrarix_h3_core";
        public const string HelixDb = "pelrarix_h3_helix6";

        private readonly string _data = TestDb.TempFolder();

        public ProcessingHost()
        {
            TestDb.Drop(CoreDb);
            TestDb.Drop(HelixDb);
            var ctx = new StartupContext("data=" + _data, "dbhost=127.0.0.1");
            var config = new ConfigFileProvider(new AppFolderInfo(ctx));
            config.SetValue("MainDBName", CoreDb);
            config.SetValue("PostgresDBName", HelixDb);
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            BaseUrl = "http://127.0.0.1:" + ((IPEndPoint)probe.LocalEndpoint).Port + "/helix6";
            probe.Stop();
            config.SetValue("Helix6BaseUrl", BaseUrl);
            Bootstrap.Start(ctx, null, c => Container = c, null);
            ImageFolder = Path.Combine(_data, "images");
            WaitFor(() => 1L.Equals(TestDb.Scalar(HelixDb, "SELECT COUNT(*) FROM \"Users\"")));
        }

        public IContainer Container { get; private set; }
        public string BaseUrl { get; }
        public string ImageFolder { get; }

        public T Resolve<T>() => Container.Resolve<T>();

        public void Publish<T>(T message) where T : class, Pelrarix.Common.Messaging.IEvent => Resolve<IEventAggregator>().PublishEvent(message);

        public static object Sql(string sql) => TestDb.Scalar(HelixDb, sql);

        /// <summary>Waits up to 20 s for the condition (the plug-in handles plates on the thread pool).</summary>
        public static bool WaitFor(Func<bool> condition)
        {
            var watch = Stopwatch.StartNew();
            while (!condition())
            {
                if (watch.Elapsed > TimeSpan.FromSeconds(20)) return false;
                Thread.Sleep(50);
            }
            return true;
        }

        /// <summary>A plate read at the given time, with an OCR image where the plate stands at (20,30)-(120,60) and an environment image.</summary>
        public static AlprPlate Plate(string number, DateTime takenOn, int direction = 0, bool images = false)
        {
            var ts = takenOn.Ticks / 10000;
            var plate = new AlprPlate(ts)
            {
                PlateNumber = number, NumCharacters = number.Length, PlateCountry = "ESP", VehicleMake = "", VehicleModel = "", VehicleColor = "",
                PlatePosition = new[] { 20, 30, 120, 60 }, GlobalConfidence = 90, VehicleDirection = (TypeVehicleDirection)direction
            };
            if (images)
            {
                plate.ImageOcr = Image(ts, 160, 90);
                plate.ImageEnvironment = Image(ts, 320, 180);
            }
            return plate;
        }

        private static VxImage Image(long ts, int width, int height)
        {
            using (var bitmap = new Bitmap(width, height))
            {
                using (var g = Graphics.FromImage(bitmap)) g.Clear(Color.Gray);
                return VxImage.vxCreateFromBitmap(bitmap, ts, 90, VxImage.ImageType.VX_JPEG, 0, null);
            }
        }

        public void Dispose()
        {
            Resolve<IEventAggregator>().PublishEvent(new ApplicationShutdownRequested());
            Directory.Delete(_data, true);
        }
    }

    [CollectionDefinition("Processing")]
    public class ProcessingCollection : ICollectionFixture<ProcessingHost>
    {
    }
}
