/*
 * Authorization storage contract over the shared async repository. It adds a lookup that returns
 * the authorizations matching a plate, a date and a zone id.
 */
using LinqKit;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
    public interface IAuthorizationRepository : IBasicRepositoryAsync<Authorization>
    {
        Task<List<Authorization>> FindAuthorizationAsync(string plate, DateTime date, int zoneId);
    }
}
