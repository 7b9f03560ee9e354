// Stand-in for the video-management server ("VMS") and its SDK wrapper CPPCli (a Windows-only C++/CLI DLL, not
// served; the server commands cameras and is not to be had here). Only the members that 015 EvroNor and 002
// VxPlatesConfigurer call. The server is held in memory: its user and data sources come from the text file named by
// the environment variable CPPCLI_CORE, one item a line, fields separated by tabs:
//     user    <name>  <password>
//     camera  <data source id>  <host device id>  <name>
// its situations and the events injected stay in memory (Core.Of(file) reads them back). It knows no SDK licence key,
// so a login with the right credentials answers TrialMode, a wrong one Unauthorized; no file: UnableToConnect.
using System;
using System.Collections.Generic;
using System.Collections.Concurrent;
using System.IO;
using System.Linq;

namespace CPPCli
{
    public static class Results
    {
        public enum Value
        {
            Success,
            TrialMode,
            NoApplicationPermissions,
            Unauthorized,
            UnableToConnect,
            NotFound
        }
    }

    public class Device
    {
        public string Id { get; set; }
    }

    public class DataSource
    {
        public enum Types
        {
            Camera
        }

        public string Id { get; set; }
        public string Name { get; set; }
        public Types Type { get; set; }
        public Device HostDevice { get; set; }
    }

    public class Situation
    {
        public string Type { get; set; }
        public string Name { get; set; }
        public int Severity { get; set; }
        public bool ShouldExpandBanner { get; set; }
    }

    public class NewSituation : Situation
    {
    }

    public class NewEvent : IDisposable
    {
        public string SituationType { get; set; }
        public DateTime Time { get; set; }
        public string GeneratorDeviceId { get; set; }
        public string SourceDeviceId { get; set; }
        public List<KeyValuePair<string, string>> Properties { get; set; }

        public void Dispose()
        {
        }
    }

    /// <summary>The server of one file: its user, data sources, situations and the events injected into it.</summary>
    public class Core
    {
        private static readonly ConcurrentDictionary<string, Core> Cores = new ConcurrentDictionary<string, Core>();

        public string User { get; private set; }
        public string Password { get; private set; }
        public List<DataSource> DataSources { get; } = new List<DataSource>();
        public List<Situation> Situations { get; } = new List<Situation>();
        public List<NewEvent> Events { get; } = new List<NewEvent>();

        public static Core Of(string file)
        {
            return Cores.GetOrAdd(Path.GetFullPath(file), path =>
            {
                var core = new Core();
                foreach (var fields in File.ReadAllLines(path).Select(l => l.Split('\t')))
                {
                    if (fields[0] == "user")
                    {
                        core.User = fields[1];
                        core.Password = fields[2];
                    }
                    else if (fields[0] == "camera")
                    {
                        core.DataSources.Add(new DataSource { Id = fields[1], HostDevice = new Device { Id = fields[2] }, Name = fields[3], Type = DataSource.Types.Camera });
                    }
                }
                return core;
            });
        }
    }

    public class VXSystem : IDisposable
    {
        private Core _core;

        public VXSystem(string ip, string licenseKey)
        {
        }

        public Results.Value Login(string user, string password)
        {
            var file = Environment.GetEnvironmentVariable("CPPCLI_CORE");
            if (string.IsNullOrEmpty(file) || !File.Exists(file))
            {
                return Results.Value.UnableToConnect;
            }
            var core = Core.Of(file);
            if (user != core.User || password != core.Password)
            {
                return Results.Value.Unauthorized;
            }
            _core = core;
            return Results.Value.TrialMode;
        }

        public List<DataSource> GetDataSources()
        {
            return _core.DataSources.ToList();
        }

        public List<DataSource> GetDataSourcesByType(DataSource.Types type)
        {
            return _core.DataSources.Where(d => d.Type == type).ToList();
        }

        public List<Situation> GetSituations()
        {
            lock (_core)
            {
                return _core.Situations.ToList();
            }
        }

        public Results.Value AddSituation(NewSituation situation)
        {
            lock (_core)
            {
                _core.Situations.Add(situation);
            }
            return Results.Value.Success;
        }

        public Results.Value InjectEvent(NewEvent newEvent)
        {
            lock (_core)
            {
                if (!_core.Situations.Any(s => s.Type == newEvent.SituationType) || !_core.DataSources.Any(d => d.HostDevice.Id == newEvent.SourceDeviceId))
                {
                    return Results.Value.NotFound;
                }
                _core.Events.Add(newEvent);
            }
            return Results.Value.Success;
        }

        public void Dispose()
        {
            _core = null;
        }
    }
}
