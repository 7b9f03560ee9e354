using System.Collections.Generic;
using System.Linq;
using Pelrarix.plugin.HelixServer.Services.Audits;

namespace Pelrarix.plugin.HelixServer.API.Audits
{
    /// <summary>
    /// responsible for implementing class member values from Audit to AuditResource
    /// </summary>
    public static class AuditResourceMapper
    {
        public static AuditResource ToResource(this Audit model)
        {
            return model == null
                ? null
                : new AuditResource
                {
                    Id = model.Id,

                    Action = model.Action,
                    Details = model.Details,
                    Failed = model.Result != MethodResult.OK,
                    SourceAddress = model.SourceAddress,
                    Timestamp = model.Timestamp,
                    UserId = model.UserId
                };
        }

        /// <summary>
        /// Responsible for implementing a List of model members into a new Audit Resource object 
        /// </summary>
        /// <param name="audits"></param>
        /// <returns></returns>
        public static List<AuditResource> ToResource(this IEnumerable<Audit> audits)
        {
            return audits.Select(ToResource).ToList();
        }
    }
}
