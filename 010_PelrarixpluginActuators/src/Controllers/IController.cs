/*
 * Contract that every actuator controller implements; ActuatorsPlugin picks an implementation by
 * class name.
 */
namespace Pelrarix.plugin.Actuators.Controllers
{
    /// <summary>
    /// The result is only logged by the caller: true means triggered, false means it failed.
    /// </summary>
    public interface IController
    {
        //------------------------------------------------------
        //
        //  Methods
        //
        //------------------------------------------------------

        bool Trigger(Actuator actuator);
    }
}
