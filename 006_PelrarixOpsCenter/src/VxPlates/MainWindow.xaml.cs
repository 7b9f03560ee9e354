using System.Windows;
using Pelrarix.Common.Messaging;
using Pelrarix.OpsCenter.Events;
using Pelrarix.OpsCenter.Log;
using Pelrarix.OpsCenter.Proxies;
using Pelrarix.OpsCenter.Resources;

namespace VxPlates
{
    public partial class App : System.Windows.Application
    {
    }
}
