using System;
using System.Windows;
using Pelrarix.plugin.EvroNor;

namespace VxPlatesConfigurer
{
    /// <summary>Sets the core's cameras to plate readers; Save goes on to the Helix-6 setup, closing goes back to the login.</summary>
    public partial class DevicesWindow
    {
        private readonly ILoginWindow _loginWindow;
        private readonly ISetupModel _model;
        private readonly IHelix6Configurer _helix6Configurer;

        public DevicesWindow(ILoginWindow loginWindow, ISetupModel model, IHelix6Configurer helix6Configurer)
        {
            InitializeComponent();
            _loginWindow = loginWindow;
            DataContext = _model = model;
            _helix6Configurer = helix6Configurer;
        }

        private void Add_Click(object sender, RoutedEventArgs e)
        {
            if (_model.SelectedCamera == null || !int.TryParse(_model.ReaderId, out var readerId))
                return;
            _model.ConfiguredDevices.Add(new ReaderToDeviceModel { PlateReaderId = readerId, FriendlyName = _model.SelectedCamera.Name });
            _model.AvailableDevices.Remove(_model.SelectedCamera);
        }

        private void Remove_Click(object sender, RoutedEventArgs e)
        {
            if (_model.SelectedDevice == null)
                return;
            _model.ConfiguredDevices.Remove(_model.SelectedDevice);
            _model.InitializeDevices();
        }

        private void Save_Click(object sender, RoutedEventArgs e)
        {
            _model.Save();
            new SetupHelix6(_loginWindow, _helix6Configurer).Show();
            Closed -= Window_Closed;
            Close();
        }

        private void Window_Closed(object sender, EventArgs e)
        {
            _loginWindow.Show();
        }
    }
}
