/*
 * Code-behind for a WPF control that switches between three panels (login, loading, main) and
 * passes button, list and menu actions to the model held in DataContext. Messages from the event
 * aggregator arrive off the UI thread, so each handler runs its UI work through
 * Dispatcher.InvokeAsync. Credential and connection events choose which panel is shown, and
 * credential changes refill the login text boxes. The connect button only writes credentials to
 * the plugin configuration and does not change the panel itself. Most handlers cast DataContext
 * and call the model with a null-conditional, so nothing runs when no model is set.
 */
using System;
using System.Diagnostics;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Text.RegularExpressions;
using System.Windows.Input;
using System.Windows.Threading;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.OpsCenter.Events;
using NLog;

namespace Pelrarix.OpsCenter
{
  public partial class PelrarixControl : IPelrarixControl,
    IHandleAsync<InvalidLoginCredentialEvent>,
    IHandleAsync<ValidLoginCredentialEvent>,
    IHandleAsync<LoginCredentialChanged>,
    IHandleAsync<SignalRDisconnectedEvent>,
    IHandleAsync<SignalRConnectedEvent>
  {
    private readonly NLog.Logger _logger;
    private readonly IEventAggregator _eventAggregator;
    private readonly IPelrarixPluginConfiguration _pluginConfiguration;

    /// <summary>
    /// Matches one or more characters that are not a digit, dot or minus sign;
    /// TextBox_PreviewTextInput uses it to reject such input.
    /// </summary>
    private static readonly Regex _regex = new Regex("[^0-9.-]+"); //regex that matches disallowed text

    public PelrarixControl(NLog.Logger logger, IEventAggregator eventAggregator,  IPelrarixPluginConfiguration pluginConfiguration, IPelrarixPluginModel pelrarixModel)
    {
      logger.Trace("Creating PelrarixControl");

      _logger = logger;
      _eventAggregator = eventAggregator;
      _pluginConfiguration = pluginConfiguration;

      // Assigned before InitializeComponent, so bindings declared in the XAML resolve against the
      // model from the start.
      DataContext = pelrarixModel;

      InitializeComponent();
    }

    private void ConnectButton_Click(object sender, RoutedEventArgs e)
    {
      // Only the key and URL come from the form; the other settings are fixed, with Listtime at 24
      // and the prebuffer and list values at 0.
      var credentials = new LoginCredentials
      {
        ApiKey = ApiKey.Text,
        URL = Helix6Connection.Text,
        Prebuffer = 0,
        Blacklist = 0,
        Whitelist = 0,
        Listtime = 24
      };

      // The whole credentials object is replaced on the configuration; the visible panel is left
      // unchanged here.
      _pluginConfiguration.LoginCredentials = credentials;

    }

    
    /// <summary>
    /// Each Show method makes exactly one of the three grids visible and collapses the other two,
    /// so the caller picks the screen by which method it calls.
    /// </summary>
    public void ShowErrorConnection()
    {
        label.Content = "Disconnected from VxPlates. Reconnecting ...";
        LoginGrid.Visibility = Visibility.Collapsed;
        MainGrid.Visibility = Visibility.Collapsed;
        LoadingGrid.Visibility = Visibility.Visible;
    }

    public void ShowApplication()
    {
      LoginGrid.Visibility = Visibility.Collapsed;
      MainGrid.Visibility = Visibility.Visible;
      LoadingGrid.Visibility = Visibility.Collapsed;

      // Hard cast: a DataContext of another type would throw here, while a null one skips
      // resetting ShowImage.
      var model = (IPelrarixPluginModel)DataContext;
      if (model != null)
        model.ShowImage = false;
    }

    public void ShowLogin()
    {
      LoginGrid.Visibility = Visibility.Visible;
      MainGrid.Visibility = Visibility.Collapsed;
      LoadingGrid.Visibility = Visibility.Collapsed;
    }

    private void SearchButton_Click(object sender, RoutedEventArgs e)
    {

           ((IPelrarixPluginModel)DataContext)?.DoSearch();

    }

    private void SearchListButton_Click(object sender, RoutedEventArgs e)
    {

      ((IPelrarixPluginModel)DataContext)?.DoSearchList();

    }

    private void PreviousPage_Click(object sender, RoutedEventArgs e)
    {
       ((IPelrarixPluginModel)DataContext)?.GoPreviousPage();
    }

    private void NextPage_Click(object sender, RoutedEventArgs e)
    {
      ((IPelrarixPluginModel)DataContext)?.GoNextPage();
    }

    private void FirstPage_Click(object sender, RoutedEventArgs e)
    {
      ((IPelrarixPluginModel)DataContext)?.GoFirstPage();
    }

    private void LastPage_Click(object sender, RoutedEventArgs e)
    {
      ((IPelrarixPluginModel)DataContext)?.GoLastPage();
    }

    private void PreviousPageList_Click(object sender, RoutedEventArgs e)
    {
      ((IPelrarixPluginModel)DataContext)?.GoPreviousPageList();
    }

    private void NextPageList_Click(object sender, RoutedEventArgs e)
    {
      ((IPelrarixPluginModel)DataContext)?.GoNextPageList();
    }

    private void FirstPageList_Click(object sender, RoutedEventArgs e)
    {
      ((IPelrarixPluginModel)DataContext)?.GoFirstPageList();
    }

    private void LastPageList_Click(object sender, RoutedEventArgs e)
    {
      ((IPelrarixPluginModel)DataContext)?.GoLastPageList();
    }

    /// <summary>
    /// Changing the combo box selection reruns the list search, so the list follows the new choice
    /// without pressing the search button.
    /// </summary>
    private void ComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
    {
      ((IPelrarixPluginModel)DataContext)?.DoSearchList();
    }

    private void SaveSelectedItem_Click(object sender, RoutedEventArgs e)
    { 
      ((IPelrarixPluginModel)DataContext)?.SaveSelectedItem();
    }

    /// <summary>
    /// Opens the add form, clearing and disabling the list so no item can be selected while a new
    /// one is entered.
    /// </summary>
    private void CreateItemButton_Click(object sender, RoutedEventArgs e)
    {
      if (((IPelrarixPluginModel)DataContext) != null)
        {
            listItem.UnselectAll();
            listItem.IsEnabled = false;
            AddItemGrid.Visibility = Visibility.Visible;
        }
    }

    private void CreateListItemButton2_Click(object sender, RoutedEventArgs e)
    {
      ((IPelrarixPluginModel)DataContext)?.SaveNewItem();
        // Hidden keeps the grid's layout space, unlike the Collapsed used for the main panels; the
        // list is re-enabled whether or not a model was present.
        AddItemGrid.Visibility = Visibility.Hidden;
        listItem.IsEnabled = true;
    }

    /// <summary>
    /// Cancels the add form without saving, undoing what CreateItemButton_Click set.
    /// </summary>
    private void Button_Click(object sender, RoutedEventArgs e)
    {
      AddItemGrid.Visibility = Visibility.Hidden;
      listItem.IsEnabled = true;
    }

    private void Button_Click_1(object sender, RoutedEventArgs e)
    {
            ((IPelrarixPluginModel)DataContext)?.DeleteSelecteditem();
        }

        /// <summary>
        /// Shows the login panel first, then reports the error unless the event marks a logout, so
        /// a logout returns to login without a message box.
        /// </summary>
        public async Task HandleAsync(InvalidLoginCredentialEvent message)
        {
            await Dispatcher.InvokeAsync(() =>
            {
                ShowLogin();
            });

            if (message.Logout == false)
            MessageBox.Show("Error connecting with server", "EvroNor Plates Plugin");
        }

        public async Task HandleAsync(ValidLoginCredentialEvent message)
        {
            await Dispatcher.InvokeAsync(() =>
            {
                ShowApplication();

            });

        }

        /// <summary>
        /// With valid credentials both text boxes are refilled; otherwise only the API key is
        /// blanked and the URL stays as it was.
        /// </summary>
        public async Task HandleAsync(LoginCredentialChanged message)
        {
            await Dispatcher.InvokeAsync(() =>
            {
                if (LoginCredentialHelper.IsValid(message.LoginCredentials))
                {
                    Helix6Connection.Text = message.LoginCredentials.URL;
                    ApiKey.Text = message.LoginCredentials.ApiKey;
                }
                else
                {
                    ApiKey.Text = "";
                }
            });
        }

        private void listPlate_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ((IPelrarixPluginModel)DataContext)?.ShowSelectedEntrance();
        }

        private void listPlateLive_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ((IPelrarixPluginModel)DataContext)?.ShowSelectedLiveEntrance();
        }
        /// <summary>
        /// Hides the login and main panels and shows the loading panel with a reconnecting message
        /// until SignalRConnectedEvent shows the main panel again.
        /// </summary>
        public async Task HandleAsync(SignalRDisconnectedEvent message)
        {
            await Dispatcher.InvokeAsync(() =>
            {
                ShowErrorConnection();
            });
            

        }

        public async Task HandleAsync(SignalRConnectedEvent message)
        {
            await Dispatcher.InvokeAsync(() =>
            {
                ShowApplication();
            });

        }

        private void Logout_click(object sender, RoutedEventArgs e)
        {
            // The dialog defaults to No, so only an explicit Yes clears the stored configuration
            // and returns to the login panel.
            if (MessageBox.Show("This will delete the current credentials. Are you sure?", "Logout", MessageBoxButton.YesNo, MessageBoxImage.Question ,MessageBoxResult.No)==MessageBoxResult.Yes)
            {
                _pluginConfiguration.Clear();
                Dispatcher.Invoke(() =>
                {

                    ShowLogin();
                });
            }
        }

        /// <summary>
        /// Setting Handled stops the text reaching the box: typing "a" matches the regex and is
        /// dropped, while "5" or "-" gets through.
        /// </summary>
        private void TextBox_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            e.Handled = _regex.IsMatch(e.Text);
        }



        public void Refresh()
        {
          
        }

        /// <summary>
        /// Forwards subscriptions on the interface's event to the element's own Loaded event.
        /// </summary>
        event RoutedEventHandler IPelrarixControl.Loaded
        {
            add { Loaded += value; }
            remove { Loaded -= value; }
        }

        private void MenuItemAddWhitelist_Click(object sender, RoutedEventArgs e)
        {
           ((IPelrarixPluginModel)DataContext)?.AddSelectedToWhitelist(false);
        }

        private void MenuItemAddBlacklist_Click(object sender, RoutedEventArgs e)
        {
           ((IPelrarixPluginModel)DataContext)?.AddSelectedToBlacklist(false);
        }
        /// <summary>
        /// The Live menu handlers pass true and the others false to the same model methods.
        /// </summary>
        private void MenuItemAddWhitelistLive_Click(object sender, RoutedEventArgs e)
        {
           ((IPelrarixPluginModel)DataContext)?.AddSelectedToWhitelist(true);
        }

        private void MenuItemAddBlacklistLive_Click(object sender, RoutedEventArgs e)
        {
            ((IPelrarixPluginModel)DataContext)?.AddSelectedToBlacklist(true);
        }
    }
}
