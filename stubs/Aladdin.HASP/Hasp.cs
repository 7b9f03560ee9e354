// Stand-in for the licence dongle's .NET API (Aladdin.HASP). No dongle can be reached here, so a
// login for any feature is refused and no session information is given.
using System;

namespace Aladdin.HASP
{
    public enum HaspStatus
    {
        StatusOk = 0,
        HaspNotFound = 7
    }

    public class HaspFeature
    {
        public int FeatureId { get; private set; }

        public static HaspFeature FromFeature(int featureId)
        {
            return new HaspFeature { FeatureId = featureId };
        }
    }

    public class Hasp : IDisposable
    {
        public Hasp(HaspFeature feature)
        {
            Feature = feature;
        }

        public HaspFeature Feature { get; private set; }

        public HaspStatus Login(string vendorCode)
        {
            return HaspStatus.HaspNotFound;
        }

        public HaspStatus GetSessionInfo(string format, ref string info)
        {
            return HaspStatus.HaspNotFound;
        }

        public void Dispose()
        {
        }
    }
}
