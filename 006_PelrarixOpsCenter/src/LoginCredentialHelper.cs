namespace Pelrarix.OpsCenter
{
    using System;
    using System.Security;
    using Pelrarix.Common.Extensions;
    using Pelrarix.Common.Http;

    /// <summary>
    ///     Helper class for login credentials
    /// </summary>
    public static class LoginCredentialHelper
    {
        /// <summary>
        ///     Checks if it is valid
        /// </summary>
        /// <param name="login">Login Credential instance</param>
        /// <returns>True if it is</returns>
        public static bool IsValid(this LoginCredentials login)
        {
            if (login == null)
            {
                return false;
            }

            if (login.ApiKey.IsNullOrWhiteSpace() || login.URL.IsNullOrWhiteSpace())
            {
                return false;
            }

            try
            {
                var uri = new HttpUri(login.URL);
            }
            catch (Exception)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        ///     Checks if it is not valid
        /// </summary>
        /// <param name="login">Login Credential instance</param>
        /// <returns>True if it is</returns>
        public static bool IsNotValid(this LoginCredentials login)
        {
            return !IsValid(login);
        }
    }
}
