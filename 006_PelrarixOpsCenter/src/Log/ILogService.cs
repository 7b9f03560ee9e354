/*
 * Contract that lists the available NLog levels and reapplies the logging configuration.
 */
using NLog;
using System.Collections.Generic;

namespace Pelrarix.OpsCenter.Log
{
    public interface ILogService
    {
        List<LogLevel> GetLogLevels();

        void Reconfigure();
    }
}
