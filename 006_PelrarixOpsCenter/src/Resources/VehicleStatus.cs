/*
 * Vehicle status codes with explicit values from 0 to 7, so each stored number keeps its meaning.
 */
namespace Pelrarix.OpsCenter.Resources
{
    public enum VehicleStatus
    {
        OK = 0,
        Pending = 1,
        Confirmed = 2,
        Cancelled = 3,
        Exported = 4,
        Prescribed = 5,
        NoAuth = 6,
        SanctionPending = 7
    }
}
