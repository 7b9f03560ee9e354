/*
 * Bridges Npgsql's logging into NLog. The provider hands Npgsql one NLogLogger per requested name,
 * each backed by the NLog logger of that name. Levels map one to one, and IsEnabled defers to
 * NLog's configuration.
 */
using System;
using Npgsql.Logging;
using NLog;

namespace Pelrarix.plugin.HelixServer.Datastore
{
    internal class NLogLoggingProvider : INpgsqlLoggingProvider
    {
        public NpgsqlLogger CreateLogger(string name)
        {
            return new NLogLogger(name);
        }
    }

    internal class NLogLogger : NpgsqlLogger
    {
        private readonly Logger _log;

        internal NLogLogger(string name)
        {
            _log = LogManager.GetLogger(name);
        }

        public override bool IsEnabled(NpgsqlLogLevel level)
        {
            return _log.IsEnabled(ToNLogLogLevel(level));
        }

        public override void Log(NpgsqlLogLevel level, int connectorId, string msg, Exception exception = null)
        {
            // The connector id is appended to the text, e.g. "Opening - 3", and is also stored as
            // the ConnectorId property when nonzero.
            var logEvent = new LogEventInfo(ToNLogLogLevel(level), "", msg + " - " + connectorId);
            if(exception!=null) logEvent.Exception = exception;
            if(connectorId!=0) logEvent.Properties["ConnectorId"] = connectorId;
            _log.Log(logEvent);
        }

        private static LogLevel ToNLogLogLevel(NpgsqlLogLevel level)
        {
            switch (level)
            {
                case NpgsqlLogLevel.Trace:
                    return LogLevel.Trace;
                case NpgsqlLogLevel.Debug:
                    return LogLevel.Debug;
                case NpgsqlLogLevel.Info:
                    return LogLevel.Info;
                case NpgsqlLogLevel.Warn:
                    return LogLevel.Warn;
                case NpgsqlLogLevel.Error:
                    return LogLevel.Error;
                case NpgsqlLogLevel.Fatal:
                    return LogLevel.Fatal;
                default:
                    // Any level outside the six mapped ones throws rather than guessing a mapping.
                    throw new ArgumentOutOfRangeException("level");
            }
        }
    }
}
