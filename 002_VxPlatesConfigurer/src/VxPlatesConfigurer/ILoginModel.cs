namespace VxPlatesConfigurer
{
    /// <summary>The login to the EvroNor core and the plate events sent to it (the EvroNor row of 015).</summary>
    public interface ILoginModel
    {
        string IP { get; set; }
        string ApiKey { get; set; }
        string Username { get; set; }
        string Password { get; set; }
        bool SendAuth { get; set; }
        bool SendNoAuth { get; set; }
        bool SendRead { get; set; }
        bool SendBlacklist { get; set; }
        bool Login();
        void Save();
    }
}
