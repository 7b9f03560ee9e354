using System.Collections.ObjectModel;
using CPPCli;
using Pelrarix.plugin.EvroNor;

namespace VxPlatesConfigurer
{
    /// <summary>The cameras of the EvroNor core and the plate readers they are set to (the devices window).</summary>
    public interface ISetupModel
    {
        ObservableCollection<DataSource> AvailableDevices { get; set; }
        ObservableCollection<ReaderToDeviceModel> ConfiguredDevices { get; set; }
        DataSource SelectedCamera { get; set; }
        ReaderToDeviceModel SelectedDevice { get; set; }
        string ReaderId { get; set; }
        void InitializeDevices();
        void Save();
    }
}
