/*
 * Triggers an Avigilon actuator by passing its address, credentials, state and period to a
 * ClsAvigilonDO, then calling its Trigger.
 */
using Access_Actuators;

using NLog;

namespace Pelrarix.plugin.Actuators.Controllers
{
    public class AvigilonController : IController
    {
        //------------------------------------------------------
        //
        //  IController Implementation
        //
        //------------------------------------------------------
        /// <inheritdoc/>
        public bool Trigger(Actuator actuator)
        {
            ClsAvigilonDO avigilon = new ClsAvigilonDO();

            // ClsAvigilonDO.Trigger runs only when Initialize returns true. State and Period are
            // passed as stored, not converted to a boolean.
            return avigilon.Initialize(actuator.IP, actuator.Port, actuator.User, actuator.Password, actuator.State, actuator.Period) && avigilon.Trigger();
        }
    }
}
