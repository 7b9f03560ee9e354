/*
 * Service layer for authorizations that passes calls to the repository. Add and update first stamp
 * RequestedOn and upper-case the plate, so stored plates share one casing. The lookup by plate,
 * date and zone is forwarded as given.
 */
#region

using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Core.Datastore;

#endregion

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
	public class AuthorizationService : IAuthorizationService
	{
		private readonly IAuthorizationRepository _authorizationRepository;
		private readonly Logger _logger;

		public AuthorizationService(IAuthorizationRepository authorizationRepository, Logger logger)
		{
			_authorizationRepository = authorizationRepository;
			_logger = logger;
		}

		public async Task<Authorization> AddAsync(Authorization model)
		{
			// Uses local time, not UTC, and overwrites any RequestedOn the caller set. A null
			// Plate throws here, before anything is inserted.
			model.RequestedOn = DateTime.Now;
			model.Plate = model.Plate.ToUpperInvariant();
			return await _authorizationRepository.InsertAsync(model).ConfigureAwait(false);
		}

		public async Task<List<Authorization>> AllAsync()
		{
			return await _authorizationRepository.AllAsync().ConfigureAwait(false);
		}

		public async Task DeleteAsync(int id)
		{
			await _authorizationRepository.DeleteAsync(id).ConfigureAwait(false);
		}

		public async Task<List<Authorization>> FindAuthorizationAsync(string plate, DateTime date, int zoneId)
		{
            // The plate is passed as received and is not upper-cased here, unlike in add and
            // update.
            return await _authorizationRepository.FindAuthorizationAsync(plate, date, zoneId).ConfigureAwait(false);
		}

		public async Task<Authorization> GetAsync(int id)
		{
			return await _authorizationRepository.GetAsync(id).ConfigureAwait(false);
		}

		public async Task<PagingSpec<Authorization>> PagedAsync(PagingSpec<Authorization> pagingSpec)
		{
			return await _authorizationRepository.GetPagedAsync(pagingSpec).ConfigureAwait(false);
		}

		public async Task<Authorization> UpdateAsync(Authorization model)
		{
			// Update also resets RequestedOn, so after an edit the field holds the time of the
			// last save, not of the first request.
			model.RequestedOn = DateTime.Now;
			model.Plate = model.Plate.ToUpperInvariant();
			return await _authorizationRepository.UpdateAsync(model).ConfigureAwait(false);
		}
	}
}
