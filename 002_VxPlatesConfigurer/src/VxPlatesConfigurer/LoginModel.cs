using CPPCli;
using Pelrarix.plugin.EvroNor;

namespace VxPlatesConfigurer
{
    public class LoginModel : ILoginModel
    {
        private readonly IEvroNorService _evroNorService;

        public string IP { get; set; }

        /// <summary>The SDK key handed to the core at login; the EvroNor row does not hold it.</summary>
        public string ApiKey { get; set; }

        public string Username { get; set; }

        public string Password { get; set; }

        public bool SendAuth { get; set; }

        public bool SendNoAuth { get; set; }

        public bool SendRead { get; set; }

        public bool SendBlacklist { get; set; }

        public LoginModel(IEvroNorService evroNorService)
        {
            _evroNorService = evroNorService;
            var model = _evroNorService.GetModel();
            if (model != null)
            {
                IP = model.CoreIP;
                Username = model.Username;
                Password = model.Password;
                SendAuth = model.SendAuth;
                SendNoAuth = model.SendNoAuth;
                SendRead = model.SendRead;
                SendBlacklist = model.SendBlacklist;
            }
        }

        public bool Login()
        {
            using (var vx = new VXSystem(IP, ApiKey))
            {
                var res = vx.Login(Username, Password);
                return res == Results.Value.Success || res == Results.Value.NoApplicationPermissions;
            }
        }

        public void Save()
        {
            _evroNorService.SetModel(new EvroNorModel
            {
                CoreIP = IP,
                Username = Username,
                Password = Password,
                SendAuth = SendAuth,
                SendNoAuth = SendNoAuth,
                SendRead = SendRead,
                SendBlacklist = SendBlacklist
            });
        }
    }
}
