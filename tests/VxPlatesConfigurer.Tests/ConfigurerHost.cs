using System;
using System.IO;
using Pelrarix.Common.Composition;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Core.Configuration;
using Pelrarix.Framework.Tests;
using Xunit;

namespace VxPlatesConfigurer.Tests
{
    /// <summary>
    /// 002's start without its windows: the bootstrap on databases of its own, the VMS stand-in's file (user admin/secret,
    /// cameras "Gate A" and "Exit B"), and the login entered as the login window hands it on.
    /// </summary>
    public class ConfigurerHost : IDisposable
    {
        public const string CoreDb = "pelrarix_configurer_core";
        public const string HelixDb = "pelrarix_configurer_helix6";

        private readonly string _data = Path.Combine(Path.GetTempPath(), "vxplates-" + Guid.NewGuid().ToString("N"));

        public ConfigurerHost()
        {
            TestDb.Drop(CoreDb);
            TestDb.Drop(HelixDb);
            Directory.CreateDirectory(_data);
            var vms = Path.Combine(_data, "vms.txt");
            File.WriteAllLines(vms, new[] { "user\tadmin\tsecret", "camera\tds-1\tdev-1\tGate A", "camera\tds-2\tdev-2\tExit B" });
            Environment.SetEnvironmentVariable("CPPCLI_CORE", vms);
            var ctx = new StartupContext("data=" + _data, "dbhost=127.0.0.1");
            var config = new ConfigFileProvider(new AppFolderInfo(ctx));
            config.SetValue("MainDBName", CoreDb);
            config.SetValue("PostgresDBName", HelixDb);
            Container = Bootstrap.Start(ctx);
            var login = Container.Resolve<ILoginModel>();
            login.IP = "127.0.0.1";
            login.Username = "admin";
            login.Password = "secret";
            login.ApiKey = "";
        }

        public IContainer Container { get; private set; }

        public void Dispose()
        {
            Directory.Delete(_data, true);
        }
    }

    [CollectionDefinition("Configurer")]
    public class ConfigurerCollection : ICollectionFixture<ConfigurerHost>
    {
    }
}
