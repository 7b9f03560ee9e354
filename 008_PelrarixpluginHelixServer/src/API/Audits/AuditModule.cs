/*
 * Exposes audit records over REST by handing the base module four handlers: one record by id, all
 * records, a filtered and sorted page, and a file name for exports. The paged handler turns a JSON
 * list of filter keys and a parallel JSON list of values into one AND-combined predicate on Audit.
 * It also renames the "failed" sort column to Result. The finished PagingSpec goes through
 * ApplyToPageAsync to the audit service and comes back mapped by AuditResourceMapper. If the key
 * and value counts differ, it returns an empty page without querying. A filter whose value won't
 * parse is logged and skipped.
 */
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Services.Audits;

using System.IO;
using System;
using System.Threading.Tasks;
using LinqKit;
using NLog;
using System.Collections.Generic;
using Pelrarix.Common.Serializer;

namespace Pelrarix.plugin.HelixServer.API.Audits
{
    /// <summary>
    /// Only wires handlers into the base module; request routing and export writing happen there.
    /// </summary>
    public class AuditModule : PelrarixRestModule<AuditResource>
    {
        private readonly IAuditService _auditService;
        private readonly Logger _logger;
        private readonly IResourceExporter _resourceExporter;

        public AuditModule(IAuditService auditService, IResourceExporter resourceExporter, Logger Logger
            ) : base(auditService)
        {

            this._logger = Logger;
            this._auditService = auditService;
            this._resourceExporter = resourceExporter;
            GetResourceByIdAsync = GetAuditAsync;
            GetResourcePagedAsync = AuditPagedAsync;
            GetResourceAllAsync = GetAllAuditAsync;
            // The export handler only supplies a target path; nothing is written to disk here.
            GetExport = GetExportFilename;
        }

        private string GetExportFilename()
        {
            // Each call joins the exporter's temp folder with a fresh GUID plus ".csv", so
            // repeated exports never share a file name.
            string downloadPath = Path.Combine(_resourceExporter.GetTempFolder(), String.Format("{0}.csv", Guid.NewGuid().ToString()));
            return downloadPath;
        }

        async Task<PagingResource<AuditResource>> AuditPagedAsync(PagingResource<AuditResource> pagingResource)
        {
            string sortKey = pagingResource.SortKey;
            // Audit has no "failed" field, so sorting on that column sorts on Result instead; the
            // comparison ignores case, so "Failed" also maps.
            if (sortKey.Equals("failed", StringComparison.InvariantCultureIgnoreCase))
                sortKey = "Result";

            var pagingSpec = new Pelrarix.Core.Datastore.PagingSpec<Audit>()
            {
                Page = pagingResource.Page,
                PageSize = pagingResource.PageSize,
                SortDirection = pagingResource.SortDirection,
                SortKey = sortKey,
            };

            // Filters are read only when FilterKey is non-empty; FilterValue must then hold a JSON
            // array with one entry per key, e.g. keys ["userId","failed"] and values ["5","true"]
            // give UserId == 5 AND Result != OK.
            if (pagingResource.FilterKey != null && pagingResource.FilterKey.Length > 0)
            {
                string[] fKeys = Json.Deserialize<List<string>>(pagingResource.FilterKey).ToArray();
                string[] fValues = Json.Deserialize<List<string>>(pagingResource.FilterValue).ToArray();
                // Keys and values are paired by position, so unequal counts cannot be matched; the
                // reply is an empty page with zero records.
                if (fKeys.Length != fValues.Length)
                {
                    pagingSpec.TotalRecords = 0;
                    pagingSpec.Records = new List<Audit>();
                    // The page source is a lambda that returns the prepared empty spec, so the
                    // audit service is never called on this path.
                    return await this.ApplyToPageAsync(x => Task.FromResult(pagingSpec), pagingSpec, AuditResourceMapper.ToResource).ConfigureAwait(false);
                }

                for (int i = 0; i < fKeys.Length; i++)
                {
                    string fKey = fKeys[i];
                    string fValue = fValues[i];

                    try
                    {
                        // Each entry is itself JSON and is parsed to the type its key needs; keys
                        // not listed here fall through and add no condition.
                        switch (fKey)
                        {
                            case "failed":
                                bool isFailed = Json.Deserialize<bool>(fValue);
                                // "true" keeps every non-OK result, not only one failure code;
                                // "false" keeps only OK.
                                if (isFailed)
                                    pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Result != MethodResult.OK, PredicateOperator.And);
                                else
                                    pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Result == MethodResult.OK, PredicateOperator.And);
                                break;
                            case "userId":
                                int userId = Json.Deserialize<int>(fValue);
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.UserId == userId, PredicateOperator.And);
                                break;
                            case "action":
                                string action = Json.Deserialize(fValue);
                                // Substring match, so "log" also matches longer action names that
                                // contain it.
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Action.Contains(action), PredicateOperator.And);
                                break;
                            case "details":
                                string details = Json.Deserialize(fValue);
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Details.Contains(details), PredicateOperator.And);
                                break;
                            case "dateFrom":
                                // Converted to UTC before it is captured, so the inclusive lower
                                // bound is compared in UTC.
                                DateTime dateFrom = Json.Deserialize<DateTime>(fValue).ToUniversalTime();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Timestamp >= dateFrom, PredicateOperator.And);
                                break;
                            case "dateTo":
                                // Inclusive upper bound; with dateFrom it forms a closed range on
                                // Timestamp.
                                DateTime dateTo = Json.Deserialize<DateTime>(fValue).ToUniversalTime();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Timestamp <= dateTo, PredicateOperator.And);
                                break;
                            case "sourceAddress":
                                string address = Json.Deserialize(fValue);
                                // Exact equality, unlike action and details, which match
                                // substrings.
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.SourceAddress == address, PredicateOperator.And);
                                break;

                        }
                    }
                    catch (Exception ex)
                    {
                        // Only the bad filter is dropped; the query still runs with the others, so
                        // the page can hold more rows than the caller asked for.
                        _logger.Error(ex, "Error parsing " + fKey + ", " + fValue);
                    }
                }
            }

            // Runs the real query with every condition gathered above; with no valid filters the
            // spec keeps no filter expression.
            return await this.ApplyToPageAsync(_auditService.PagedAsync, pagingSpec, AuditResourceMapper.ToResource).ConfigureAwait(false);
        }

        async Task<List<AuditResource>> GetAllAuditAsync()
        {
            var actuators = await _auditService.AllAsync().ConfigureAwait(false);
            // The whole list is mapped in one call, with no paging or filtering.
            return AuditResourceMapper.ToResource(actuators);
        }

        /// <summary>
        /// Fetches a single audit by id and maps it to its resource.
        /// </summary>
        async Task<AuditResource> GetAuditAsync(int id)
        {
            var actuator = await _auditService.GetAsync(id).ConfigureAwait(false);
            return AuditResourceMapper.ToResource(actuator);
        }
    }
}
