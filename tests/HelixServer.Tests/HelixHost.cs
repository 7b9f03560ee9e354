using Pelrarix.Core.PlateReaders;
using Pelrarix.Framework.Tests;
using Xunit;

namespace HelixServer.Tests
{
    /// <summary>
    /// The framework started in this process as the host example starts it, with the HelixServer plug-in beside the
    /// tests, on databases of its own and its API on a free loopback port; two plate readers in the core database.
    /// </summary>
    public class HelixHost : TestHost
    {
        public const string CoreDb = "pelrarix_helix_core";
        public const string HelixDb = "pelrarix_helix_helix6";

        public HelixHost()
        {
            Start(CoreDb, HelixDb, FreeHelixUrl(), c =>
            {
                c.Resolve<IPlateReaderRepository>().Insert(new PlateReader { Type = "PCPelrarixReader", EnvironmentImagesNumber = 1 });
                c.Resolve<IPlateReaderRepository>().Insert(new PlateReader { Type = "PCPelrarixReader" });
            });
            WaitFor(() => Equals("1/3/2/3", TestDb.Scalar(HelixDb, "SELECT (SELECT COUNT(*) FROM \"Users\")||'/'||(SELECT COUNT(*) FROM \"TimeFrames\")||'/'||(SELECT COUNT(*) FROM \"AuthExpressions\")||'/'||(SELECT COUNT(*) FROM \"Cameras\")")), 60);
        }
    }

    [CollectionDefinition("Helix")]
    public class HelixCollection : ICollectionFixture<HelixHost>
    {
    }
}
