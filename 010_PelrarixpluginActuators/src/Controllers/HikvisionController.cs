using Access_Actuators;

using NLog;

namespace Pelrarix.plugin.Actuators.Controllers
{
    /// <summary>
    /// Triggers a Hikvision actuator by passing its address, credentials and period to a
    /// ClsHikvisionDO, then calling its Trigger.
    /// </summary>
    public class HikvisionController : IController
    {
        //------------------------------------------------------
        //
        //  IController Implementation
        //
        //------------------------------------------------------
        /// <inheritdoc/>
        public bool Trigger(Actuator actuator)
        {
            ClsHikvisionDO HikvisionDO = new ClsHikvisionDO();

            // Channel and State are not passed here. Trigger runs only when Initialize returns
            // true.
            return HikvisionDO.Initialize(actuator.IP, actuator.Port, actuator.User, actuator.Password, actuator.Period) && HikvisionDO.Trigger();
        }
    }
}
