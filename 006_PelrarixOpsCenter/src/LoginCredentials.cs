namespace Pelrarix.OpsCenter
{
    /// <summary>
    ///     Login credentials
    /// </summary>
    public class LoginCredentials
    {
        /// <summary>
        ///     Gets or sets URL
        /// </summary>
        public string URL { get; set; }

        /// <summary>
        ///     Gets or sets API key
        /// </summary>
        public string ApiKey { get; set; }

        /// <summary>
        /// Gets or sets the prebuffer setting
        /// </summary>
        public int Prebuffer { get; set; }

        /// <summary>
        /// Gets or sets the whitelist setting
        /// </summary>
        public int Whitelist { get; set; }

        /// <summary>
        /// Gets or sets the blacklist setting
        /// </summary>
        public int Blacklist { get; set; }

        /// <summary>
        /// Gets or sets the list time setting
        /// </summary>
        public int Listtime { get; set; }
    }
}
