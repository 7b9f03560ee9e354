using System;
using System.Drawing;
using System.IO;
using BeldeNix;
using Pelrarix.Framework.Tests;
using SyriRen;
using Xunit;

namespace HelixServer.Processing.Tests
{
    /// <summary>
    /// The framework started in this process with the HelixServer and Actuators plug-ins beside the tests, on databases
    /// of its own, the API on a free loopback port, plate images kept in a folder of its own.
    /// </summary>
    public sealed class ProcessingHost : TestHost
    {
        public const string CoreDb = "pelrarix_processing_core";
        public const string HelixDb = "pelrarix_processing_helix6";

        public ProcessingHost()
        {
            BaseUrl = FreeHelixUrl();
            Start(CoreDb, HelixDb, BaseUrl);
            ImageFolder = Path.Combine(DataFolder, "images");
            WaitFor(() => 1L.Equals(TestDb.Scalar(HelixDb, "SELECT COUNT(*) FROM \"Users\"")));
        }

        public string BaseUrl { get; }
        public string ImageFolder { get; }

        public static object Sql(string sql) => TestDb.Scalar(HelixDb, sql);

        /// <summary>Waits up to 20 s for the condition (the plug-in handles plates on the thread pool).</summary>
        public static bool WaitFor(Func<bool> condition) => WaitFor(condition, 20);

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
    }

    [CollectionDefinition("Processing")]
    public class ProcessingCollection : ICollectionFixture<ProcessingHost>
    {
    }
}
