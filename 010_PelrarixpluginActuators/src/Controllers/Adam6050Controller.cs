/*
 * Triggers an Adam6050 actuator by initializing a ClsAdam6050 with the actuator's IP and port,
 * then setting one coil.
 */
using Access_Actuators;

using NLog;

namespace Pelrarix.plugin.Actuators.Controllers
{
    public class Adam6050Controller : IController
    {
        //------------------------------------------------------
        //
        //  IController Implementation
        //
        //------------------------------------------------------
        /// <inheritdoc/>
        public bool Trigger(Actuator actuator)
        {
            ClsAdam6050 Adam6050 = new ClsAdam6050();

            // The && short-circuits, so the coil is set only if Initialize returns true. State 1
            // sets the coil true, and State 0 or below sets it false.
            return Adam6050.Initialize(actuator.IP, actuator.Port) && Adam6050.ForceSingleCoil(actuator.Channel, (actuator.State > 0));
        }
    }
}
