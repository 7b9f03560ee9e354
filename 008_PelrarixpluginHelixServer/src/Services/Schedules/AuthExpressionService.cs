/*
 * Stores regular-expression authorization rules and seeds two default rules when the API starts
 * with an empty table. The repository adds nothing to the generic BasicRepository. The service
 * passes each create, read, update, delete and paging call straight to that repository. The only
 * other work it does is the seeding in HandleAsync.
 */
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Datastore;
using Pelrarix.plugin.HelixServer.Events;

namespace Pelrarix.plugin.HelixServer.Services.Schedules
{
	public class AuthExpression : ModelBase
	{
		public string RegExpression { get; set; }
		public string Description { get; set; }
	}

	public class AuthExpressionRepository : BasicRepository<AuthExpression>, IAuthExpressionRepository
	{
		public AuthExpressionRepository(IHelixDatabase database, IEventAggregator eventAggregator) : base(database, eventAggregator)
		{
		}
	}

	public class AuthExpressionService : IAuthExpressionService,
		IHandleAsync<APIStartedEvent>
	{
		private readonly IAuthExpressionRepository _authExpressionRepository;
		private readonly Logger _logger;

		/// <summary>
		/// Returns two new, unsaved records. Each pattern allows letters, then digits, then one
		/// final digit, then letters. For example, "AB1234CD" matches the even rule because its
		/// last digit, 4, is one of 0|2|4|6|8. A plate with no digit at all, such as "ABCD",
		/// matches neither rule, because that final digit group needs exactly one character.
		/// </summary>
		private IList<AuthExpression> GetDefaultRegExpressions()
		{
			return new List<AuthExpression>
			{
				new AuthExpression()
				{
					Description = "Plate number is even",
					RegExpression = @"^([a-zA-Z]*)(\d*)(0|2|4|6|8)([a-zA-Z]*)$"
				},
				new AuthExpression
				{
					Description = "Plate number is odd",
					RegExpression = @"^([a-zA-Z]*)(\d*)(1|3|5|7|9)([a-zA-Z]*)$"
				}
			};
		}

		/// <summary>
		/// Seeds only when the count is zero, so restarts do not add duplicate defaults. If a user
		/// deletes every rule, the defaults come back at the next start.
		/// </summary>
		public async Task HandleAsync(APIStartedEvent message)
		{
			if (await _authExpressionRepository.CountAsync().ConfigureAwait(false) != 0)
			{
				return;
			}

			_logger.Info("Creating default RegEx");
			var exprs = GetDefaultRegExpressions();
			await _authExpressionRepository.InsertManyAsync(exprs).ConfigureAwait(false);
		}

		public AuthExpressionService(IAuthExpressionRepository authExpressionRepository, Logger logger)
		{
			_authExpressionRepository = authExpressionRepository;
			_logger = logger;
		}

		public async Task<AuthExpression> AddAsync(AuthExpression model)
		{
			return await _authExpressionRepository.InsertAsync(model).ConfigureAwait(false);
		}

		public async Task<List<AuthExpression>> AllAsync()
		{
			return await _authExpressionRepository.AllAsync().ConfigureAwait(false);
		}

		public async Task DeleteAsync(int id)
		{
			await _authExpressionRepository.DeleteAsync(id).ConfigureAwait(false);
		}

		public async Task<AuthExpression> GetAsync(int id)
		{
			return await _authExpressionRepository.GetAsync(id).ConfigureAwait(false);
		}

		public async Task<PagingSpec<AuthExpression>> PagedAsync(PagingSpec<AuthExpression> pagingSpec)
		{
			return await _authExpressionRepository.GetPagedAsync(pagingSpec).ConfigureAwait(false);
		}

		public async Task<AuthExpression> UpdateAsync(AuthExpression model)
		{
			return await _authExpressionRepository.UpdateAsync(model).ConfigureAwait(false);
		}
	}
}
