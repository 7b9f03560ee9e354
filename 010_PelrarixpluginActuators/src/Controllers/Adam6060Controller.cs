/*
 * Triggers an Adam6060 actuator by initializing a ClsAdam6060 with the actuator's IP and port,
 * then setting one coil.
 */
using Access_Actuators;

using NLog;

namespace Pelrarix.plugin.Actuators.Controllers
{
    public class Adam6060Controller : IController
    {
        //------------------------------------------------------
        //
        //  IController Implementation
        //
        //------------------------------------------------------
        /// <inheritdoc/>
        public bool Trigger(Actuator actuator)
        {
            ClsAdam6060 Adam6060 = new ClsAdam6060();

            // Because of &&, a failed Initialize returns false without touching the coil.
            // Otherwise Channel selects the coil and State > 0 gives its value.
            return Adam6060.Initialize(actuator.IP, actuator.Port) && Adam6060.ForceSingleCoil(actuator.Channel, (actuator.State > 0));
        }
    }
}
