using System.Windows;
using Pelrarix.Common.EnvironmentInfo;

namespace VxPlatesConfigurer
{
    /// <summary>
    /// Opens the databases named by the settings (arguments key=value as the framework reads them: data=, dbhost=,
    /// dbuser=, dbpass=), then shows the login window.
    /// </summary>
    public partial class App
    {
        protected override void OnStartup(StartupEventArgs e)
        {
            base.OnStartup(e);
            var container = Bootstrap.Start(new StartupContext(e.Args));
            container.Resolve<LoginWindow>().Show();
        }
    }
}
