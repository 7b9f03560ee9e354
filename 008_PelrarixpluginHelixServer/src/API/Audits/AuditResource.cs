/*
 * Carries one audit entry over the REST API. AuditResourceMapper sets Failed whenever the audit's
 * Result is anything but MethodResult.OK.
 */
using System;
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Audits
{
    /// <inheritdoc />
    public class AuditResource : RestResource
    {
        public DateTime Timestamp { get; set; }

        public int UserId { get; set; }

        public string SourceAddress { get; set; }

        public string Action { get; set; }

        public string Details { get; set; }

        public bool Failed { get; set; }
    }
}
