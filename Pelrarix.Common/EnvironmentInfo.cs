using System;
using System.Collections.Generic;
using System.IO;
using NLog;
using NLog.Config;
using NLog.Targets;
using Pelrarix.Common.EnvironmentInfo;

namespace Pelrarix.Common.EnvironmentInfo
{
    public interface IStartupContext
    {
        Dictionary<string, string> Args { get; }
    }

    /// <summary>The program's arguments of the form key=value (a leading - or / is dropped), e.g. dbuser=, dbpass=, dbhost=, data=.</summary>
    public class StartupContext : IStartupContext
    {
        public StartupContext(params string[] args)
        {
            Args = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (var arg in args)
            {
                var pair = arg.TrimStart('-', '/').Split(new[] { '=' }, 2);
                if (pair.Length == 2) Args[pair[0]] = pair[1];
            }
        }

        public Dictionary<string, string> Args { get; private set; }
    }

    public interface IAppFolderInfo
    {
        string AppDataFolder { get; }
        string StartUpFolder { get; }
    }

    /// <summary>The program's folder, and its data folder: the argument data=, else "Pelrarix" in the user's application data.</summary>
    public class AppFolderInfo : IAppFolderInfo
    {
        public AppFolderInfo(IStartupContext startupContext)
        {
            AppDataFolder = startupContext.Args.TryGetValue("data", out var folder)
                ? Path.GetFullPath(folder)
                : Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Pelrarix");
            StartUpFolder = AppDomain.CurrentDomain.BaseDirectory;
        }

        public string AppDataFolder { get; private set; }
        public string StartUpFolder { get; private set; }
    }

    public interface IAppFolderFactory
    {
        void Register();
    }

    public class AppFolderFactory : IAppFolderFactory
    {
        private readonly IAppFolderInfo _appFolderInfo;

        public AppFolderFactory(IAppFolderInfo appFolderInfo)
        {
            _appFolderInfo = appFolderInfo;
        }

        public void Register()
        {
            Directory.CreateDirectory(_appFolderInfo.AppDataFolder);
        }
    }

    public static class OsInfo
    {
        public static bool IsOsx
        {
            get { return Environment.OSVersion.Platform == PlatformID.MacOSX || Directory.Exists("/System/Library/CoreServices"); }
        }
    }
}

namespace Pelrarix.Common.Instrumentation
{
    public static class PelrarixLogger
    {
        /// <summary>Logs to logs/&lt;appName&gt;[.date].txt in the data folder, and to the console when asked.</summary>
        public static void Register(IStartupContext startupContext, string appName, bool console = false, bool appendDate = true)
        {
            var config = new LoggingConfiguration();
            var file = new FileTarget("file")
            {
                FileName = Path.Combine(new AppFolderInfo(startupContext).AppDataFolder, "logs", appName + (appendDate ? ".${shortdate}" : "") + ".txt"),
                Layout = "${longdate}|${level}|${logger}|${message}${onexception:|${exception:format=ToString}}"
            };
            config.AddRule(LogLevel.Info, LogLevel.Fatal, file);
            if (console) config.AddRule(LogLevel.Info, LogLevel.Fatal, new ConsoleTarget("console") { Layout = file.Layout });
            LogManager.Configuration = config;
        }

        public static Logger GetLogger(Type type)
        {
            return LogManager.GetLogger(type.Name);
        }

        public static Logger GetLogger(object obj)
        {
            return GetLogger(obj.GetType());
        }
    }
}

namespace Pelrarix.Common.Messaging
{
    /// <summary>Marks the classes that can be published as events.</summary>
    public interface IEvent
    {
    }
}
