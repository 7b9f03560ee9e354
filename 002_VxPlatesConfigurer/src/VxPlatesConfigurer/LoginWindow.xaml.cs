using System.Windows;
using Pelrarix.Common.Composition;

namespace VxPlatesConfigurer
{
    /// <summary>The main window: the login to the EvroNor core; shown again when the setup windows close.</summary>
    public interface ILoginWindow
    {
        void Show();
    }

    public partial class LoginWindow : ILoginWindow
    {
        private readonly ILoginModel _model;
        private readonly IContainer _container;

        public LoginWindow(ILoginModel model, IContainer container)
        {
            InitializeComponent();
            DataContext = _model = model;
            _container = container;
            passwordBox.Password = model.Password;
        }

        private void Login_Click(object sender, RoutedEventArgs e)
        {
            _model.Password = passwordBox.Password;
            if (!_model.Login())
            {
                MessageBox.Show("Unable to log in to the EvroNor core", "Login", MessageBoxButton.OK, MessageBoxImage.Error);
                return;
            }
            new DevicesWindow(this, _container.Resolve<ISetupModel>(), _container.Resolve<IHelix6Configurer>()).Show();
            Hide();
        }
    }
}
