/*
 * Triggers an Adam6266 actuator by initializing a ClsAdam6266 with the actuator's IP and port,
 * then setting one coil.
 */
using Access_Actuators;

using NLog;

namespace Pelrarix.plugin.Actuators.Controllers
{
    public class Adam6266Controller : IController
    {
        //------------------------------------------------------
        //
        //  IController Implementation
        //
        //------------------------------------------------------
        /// <inheritdoc/>
        public bool Trigger(Actuator actuator)
        {
            ClsAdam6266 Adam6266 = new ClsAdam6266();

            // The coil is forced only when Initialize succeeds. State 2 sets it true, and State 0
            // sets it false.
            return Adam6266.Initialize(actuator.IP, actuator.Port) && Adam6266.ForceSingleCoil(actuator.Channel, (actuator.State > 0));
        }
    }
}
