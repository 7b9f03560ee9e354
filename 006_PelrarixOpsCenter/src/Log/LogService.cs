using System.Collections.Generic;
using System.Linq;
using NLog;

namespace Pelrarix.OpsCenter.Log
{
    /// <summary>The plug-in's logging, set up by PelrarixLogger.Register ("vxplatesplugin" in the data folder's logs).</summary>
    public class LogService : ILogService
    {
        public List<LogLevel> GetLogLevels()
        {
            return LogLevel.AllLoggingLevels.ToList();
        }

        /// <summary>Applies the logging configuration to the loggers made so far.</summary>
        public void Reconfigure()
        {
            LogManager.ReconfigExistingLoggers();
        }
    }
}
