using System;
using System.Collections.Generic;
using Nancy.Security;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Services.Pushbullet;

namespace Pelrarix.plugin.HelixServer.Services.Authentication
{
    public class User : NoDeleteModelBase
    {
        public Guid Identifier { get; set; }
        public string Username { get; set; }
        public string Password { get; set; }
        public DateTime PasswordExpirationDate { get; set; }
        public string ApiKey { get; set; }
        public List<string> Claims { get; set; }
        public string Email { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }
        public string UserId { get; set; }
        public int WrongLoginCount { get; set; }
        public DateTime? DisabledUntil { get; set; }
        public bool Audited { get; set; }
        public string Language { get; set; }
        public Guid Cookie { get; set; }
        public string PushbulletApikey { get; set; }
        public List<PushbulletDevice> PushbulletSelectedDevices { get; set; }

        /// <summary>The name shown in mail addresses: first and last name.</summary>
        public string NiceName
        {
            get { return (FirstName + " " + LastName).Trim(); }
        }
    }

    /// <summary>The identity of a logged-in user in a web request.</summary>
    public class Helix6User : IUserIdentity
    {
        public int Id { get; set; }
        public string UserName { get; set; }
        public IEnumerable<string> Claims { get; set; }
    }

    public static class Claims
    {
        public static readonly List<string> AllClaims = new List<string>
        {
            "Admin", "Basic", "Zones", "Cameras", "Plates", "Actuators", "Lists", "AdminLists", "Schedules", "Authorizations", "Users"
        };
    }
}
