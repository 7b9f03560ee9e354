/*
 * Records audit entries for user requests and plugin start and stop, and exposes reads over stored
 * entries. The public AddEvent takes a Nancy request context, reads the current user and remote
 * address, and writes on a background task. System events are written with user id 0 and an empty
 * address. Before each write, MustAudit checks a cached audit-all-users flag or the user's own
 * Audited setting. The flag is read from configuration at construction and refreshed when the
 * configuration is saved. A scheduled delete command trims entries past the configured day limit.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Threading.Tasks;
using Nancy;
using NLog;
using Pelrarix.Common.Serializer;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Jobs.Commands;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;

namespace Pelrarix.plugin.HelixServer.Services.Audits
{
    public class AuditService : IAuditService, IHandle<PluginStartEvent>, IHandle<PluginStopEvent>, IExecute<DeleteOldAuditCommand>, IHandle<HelixConfigSavedEvent>
    {
        private readonly IAuditRepository _auditRepository;
        private readonly Logger _logger;
        private readonly IUserService _userService;
        private readonly IHelixConfigService _configService;
        /// <summary>
        /// Cached copy of the configuration setting, set only in the constructor and on
        /// HelixConfigSavedEvent.
        /// </summary>
        private bool _auditAllUsers;

        public AuditService(IAuditRepository auditRepository, IHelixConfigService configService, IUserService userService, Logger logger)
        {
            _logger = logger;
            _auditRepository = auditRepository;
            _userService = userService;
            _configService = configService;
            _auditAllUsers = _configService.AuditAllUsers;
        }

        private void AddEvent(int userId, DateTime timestamp, string sourceAddress, string action, string details, MethodResult result)
        {
            var audit = new Audit
            {
                UserId = userId,
                Timestamp = timestamp,
                SourceAddress = sourceAddress,
                Action = action,
                Details = details,
                Result = result
            };
            _auditRepository.Insert(audit);
        }

        /// <summary>
        /// When no action is passed, CallerMemberName supplies the calling member's name as the
        /// recorded action.
        /// </summary>
        private void AddEvent(Helix6User user, string sourceAddress, object details = null, [CallerMemberName] string action = null, MethodResult result = MethodResult.OK)
        {
            // A null user, as for system events or anonymous requests, is recorded as user id 0.
            int userId = 0;
            if (user != null)
                userId = user.Id;
            // Null details become an empty string before being serialized to JSON for the Details
            // column.
            if (details == null) details = "";

            // The timestamp is local time from DateTime.Now.
            if (MustAudit(userId))
                AddEvent(userId, DateTime.Now, sourceAddress, action, details.ToJson(), result);
        }

        private bool MustAudit(int id)
        {
            // Id 0 is audited in every case, and every id is audited when the flag is on.
            if (_auditAllUsers || id == 0)
                return true;
            bool mustAudit;
            // Negative ids are not audited unless the flag is on.
            if (id > 0)
                try
                {
                    // Blocks on the async lookup to read the user's own Audited setting.
                    mustAudit = _userService.GetAsync(id).GetAwaiter().GetResult().Audited;
                }
                catch (ModelNotFoundException)
                {
                    // A user that can no longer be found is audited anyway.
                    mustAudit = true;
                }
            else
                return false;
            return mustAudit;
        }

        #region Events

        public void Handle(PluginStartEvent message)
        {
            // The action name is passed explicitly, since CallerMemberName would otherwise record
            // "Handle".
            AddSystemEvent(null, "SystemStarted");
        }

        public void Handle(PluginStopEvent message)
        {
            AddSystemEvent(null, "SystemStoped");
        }

        /// <summary>
        /// A limit of zero or less turns trimming off and keeps every entry.
        /// </summary>
        public void Execute(DeleteOldAuditCommand message, CancellationToken cancellationToken)
        {
            var days = _configService.AuditDaysLimit;
            if (days > 0)
                _auditRepository.Trim(days);
        }

        public void Handle(HelixConfigSavedEvent message)
        {
            // Later MustAudit calls see the newly saved setting.
            _auditAllUsers = _configService.AuditAllUsers;
        }

        #endregion
        /// <summary>
        /// Returns at once, and a null context records nothing. The insert runs on a thread-pool
        /// task whose exceptions the caller never sees.
        /// </summary>
        public void AddEvent(NancyContext context, object details = null, [CallerMemberName] string action = null, MethodResult result = MethodResult.OK)
        {
            if (context == null) return;
            // The user and address are read from the captured context inside the task, not before
            // it starts.
            Task.Run(() => AddEvent(context.CurrentUser as Helix6User, context.Request.UserHostAddress, details, action, result));
        }

        public async Task<Audit> GetAsync(int id)
        {
            Audit audit = await _auditRepository.GetAsync(id).ConfigureAwait(false);
            return audit;
        }

        public async Task<PagingSpec<Audit>> PagedAsync(PagingSpec<Audit> pagingSpec)
        {
            PagingSpec<Audit> result = await _auditRepository.GetPagedAsync(pagingSpec).ConfigureAwait(false);
            return result;
        }

        public async Task<List<Audit>> AllAsync()
        {
            IEnumerable<Audit> audits = await _auditRepository.AllAsync().ConfigureAwait(false);
            return audits.ToList();
        }

        /// <summary>
        /// No user and an empty address, so MustAudit always lets the entry through.
        /// </summary>
        public void AddSystemEvent(object details = null, [CallerMemberName] string action = null, MethodResult result = MethodResult.OK)
        {
            AddEvent(null, "", details, action, result);
        }

        
    }
}
