/*
 * Persisted record of one audited action, holding who performed it (as a user id with a lazily
 * loaded user), the source address, time, action name, serialized details and outcome.
 */
using System;
using Marr.Data;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Services.Authentication;

namespace Pelrarix.plugin.HelixServer.Services.Audits
{
    public class Audit : ModelBase
    {
        public DateTime Timestamp { get; set; }
        public int UserId { get; set; }
        public string SourceAddress { get; set; }
        public LazyLoaded<User> User { get; set; }
        public string Action { get; set; }
        public string Details { get; set; }
        public MethodResult Result { get; set; }
    }
}
