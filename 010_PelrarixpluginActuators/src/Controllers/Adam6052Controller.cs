/*
 * Triggers an Adam6052 actuator by initializing a ClsAdam6052 with the actuator's IP and port,
 * then setting one coil.
 */
using Access_Actuators;

using NLog;

namespace Pelrarix.plugin.Actuators.Controllers
{
    public class Adam6052Controller : IController
    {
        //------------------------------------------------------
        //
        //  IController Implementation
        //
        //------------------------------------------------------
        /// <inheritdoc/>
        public bool Trigger(Actuator actuator)
        {
            ClsAdam6052 Adam6052 = new ClsAdam6052();

            // ForceSingleCoil runs only after a successful Initialize. Any State above zero, such
            // as 1, passes true, and 0 passes false.
            return Adam6052.Initialize(actuator.IP, actuator.Port) && Adam6052.ForceSingleCoil(actuator.Channel, (actuator.State > 0));
        }
    }
}
