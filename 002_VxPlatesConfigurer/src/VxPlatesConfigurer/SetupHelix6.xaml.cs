/*
 * Code-behind for a window bound to an IHelix6Configurer set as DataContext. The folder button
 * writes the chosen path into ImageDirectory, the save button runs Save and reports the outcome,
 * and closing the window shows the login window again.
 */
using System;
using System.Windows;
using System.Windows.Forms;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Schedules;
using Pelrarix.plugin.HelixServer.Services.Zones;
using MessageBox = System.Windows.MessageBox;

namespace VxPlatesConfigurer
{
    /// <summary>
    /// Interaction logic for SetupHelix6.xaml
    /// </summary>
    public partial class SetupHelix6 
    {
        private readonly ILoginWindow _loginWindow;

        /// <summary>
        /// Chains to the parameterless constructor so InitializeComponent runs before the
        /// DataContext is set.
        /// </summary>
        public SetupHelix6(ILoginWindow loginWindow, IHelix6Configurer helix6Configurer) : this()
        {
            DataContext = helix6Configurer;
            _loginWindow = loginWindow;
        }

        public SetupHelix6()
        {
            InitializeComponent();
        }

        private void Window_Closed(object sender, EventArgs e)
        {
            // Runs however the window closes, including the Close after saving.
            _loginWindow.Show();
        }
     
        private void button_Click(object sender, RoutedEventArgs e)
        {
            using (var fbd = new FolderBrowserDialog())
            {
                var result = fbd.ShowDialog();

                // Cancelling leaves the directory unchanged.
                if (result == System.Windows.Forms.DialogResult.OK)
                {
                    var configuration = (IHelix6Configurer) DataContext;

                    // Goes through the property setter, so the config service is updated and bound
                    // controls refresh.
                    configuration.ImageDirectory = fbd.SelectedPath;
                }
            }
        }

        private void button1_Click(object sender, RoutedEventArgs e)
        {
            var configuration = (IHelix6Configurer) DataContext;
            // A null DataContext makes the button do nothing.
            if (configuration != null)
            {
                try
                {
                    if (configuration.Save())
                        MessageBox.Show("Configuration done", "Database setup", MessageBoxButton.OK,
                            MessageBoxImage.Information);
                    else
                        MessageBox.Show("Helix-6 configuration needs to be done manually", "Database setup",
                            MessageBoxButton.OK, MessageBoxImage.Error);
                    // Runs after either message but not after an exception, so a failed save
                    // leaves the window open.
                    Close();
                }
                catch (Exception ex)
                {
                    // Concatenating the exception shows its full text, stack trace included.
                    MessageBox.Show("Error storing configuration: " + ex);
                }
            }
        }
    }
}
