/*
 * Holds the setup state: notification flags copied from the login model, and the mappings from
 * plate readers to devices. The constructor loads the stored mappings, asks the VX system for its
 * cameras and lists those not yet configured. Save writes the flags back to the login model and
 * replaces the stored mappings with the in-memory list.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using CPPCli;
using Pelrarix.plugin.EvroNor;

namespace VxPlatesConfigurer
{
    public class SetupModel : ISetupModel
    {
        private readonly ILoginModel _loginModel;
        private readonly IReaderToDeviceService _readerService;

        public ObservableCollection<DataSource> AvailableDevices { get; set; }

        public ObservableCollection<ReaderToDeviceModel> ConfiguredDevices { get; set; }

        public DataSource SelectedCamera { get; set; }

        public ReaderToDeviceModel SelectedDevice { get; set; }

        public bool SendBlacklist { get; set; }

        public bool SendAuth { get; set; }

        public bool SendNoAuth { get; set; }

        public bool SendRead { get; set; }

        public string ReaderId { get; set; }

        public SetupModel(ILoginModel loginModel, IReaderToDeviceService readerService)
        {
            _loginModel = loginModel;
            _readerService = readerService;
            ConfiguredDevices = new ObservableCollection<ReaderToDeviceModel>(_readerService.All());
            AvailableDevices = new ObservableCollection<DataSource>();
            ReaderId = "1";


            // Runs after ConfiguredDevices is filled, because the filter compares against it.
            InitializeDevices();
            SendAuth = _loginModel.SendAuth;
            SendNoAuth = _loginModel.SendNoAuth;
            SendRead = _loginModel.SendRead;
            SendBlacklist = _loginModel.SendBlacklist;
        }

        private List<DataSource> GetAvailableDevices()
        {
            // Opens a VXSystem connection from the login model's address and key; it is disposed
            // when the list is returned.
            using (var vx = new VXSystem(_loginModel.IP, _loginModel.ApiKey))
            {
                var res = vx.Login(_loginModel.Username, _loginModel.Password);

                // NoApplicationPermissions still counts as logged in; any other failed result
                // gives an empty list instead of an exception.
                if (res != Results.Value.Success && res != Results.Value.NoApplicationPermissions)
                    return new List<DataSource>();

                var availableCameras = vx.GetDataSourcesByType(DataSource.Types.Camera);
                return availableCameras;
            }
        }

        public void InitializeDevices()
        {
            InitializeDevices(GetAvailableDevices());
        }

        /// <summary>Shows the cameras listed by the core that no configured device names.</summary>
        internal void InitializeDevices(List<DataSource> vx)
        {
            // Mutates the passed list. Names must be equal by exact, case-sensitive comparison:
            // with "Gate A" configured and sources "Gate A" and "Gate B", only "Gate B" remains.
            vx.RemoveAll(d => ConfiguredDevices.Any(c => c.FriendlyName.Equals(d.Name)));
            // Clearing and refilling keeps the same collection instance, so bound views see the
            // change.
            AvailableDevices.Clear();
            vx.ForEach(f => AvailableDevices.Add(f));
        }

        public void Save()
        {
            _loginModel.SendAuth = SendAuth;
            _loginModel.SendNoAuth = SendNoAuth;
            _loginModel.SendRead = SendRead;
            _loginModel.SendBlacklist = SendBlacklist;
            _loginModel.Save();

            // Stored mappings are purged and every in-memory one is inserted again with Id 0, so
            // deleted entries disappear and each insert is a fresh row.
            _readerService.Purge();
            ConfiguredDevices.ToList().ForEach(c =>
            {
                c.Id = 0;
                _readerService.Insert(c);
            });
        }

    }
}
