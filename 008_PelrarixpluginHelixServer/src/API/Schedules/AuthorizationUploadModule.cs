/*
 * Handles a POST to /api/authupload that bulk-imports authorizations from the first uploaded file.
 * The file is read as semicolon-separated text whose first line names the columns. ParseHeader
 * turns that line into a map from column name to index, and SaveAuthorizations uses the map to
 * read each later row into an Authorization, dropping rows that fail to parse. The parsed rows are
 * then added or updated through the authorization service in parallel, and the parsed list is
 * returned as JSON.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Marr.Data.Mapping;
using Nancy;
using Nancy.ModelBinding;
using Nancy.Responses;
using Nancy.Security;
using Newtonsoft.Json;
using NLog;
using Npgsql;
using Pelrarix.plugin.HelixServer.Nancy.Extensions;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Schedules;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.API.Schedules
{
    public class AuthorizationUploadModule : NancyModule
    {
        private readonly IAuthorizationService _itemService;
        private readonly Logger _logger;
        private readonly IZoneService _zoneService;

        public AuthorizationUploadModule(IAuditService auditService, IAuthorizationService itemService,
            IZoneService zoneService, Logger logger)
            : base("/api/authupload")
        {
            _logger = logger;
            _itemService = itemService;
            _zoneService = zoneService;

            // The route is async and gets the request's cancellation token, which is checked after
            // the file copy and passed to the parallel save.
            Post["/", true] = async (options, ct) => await SaveAuthorizations(ct).ConfigureAwait(false);
        }

        /// <summary>
        /// Maps each lowercased header name to its column position, e.g.
        /// "Plate;ActiveFrom;ActiveUntil" gives plate=0, activefrom=1, activeuntil=2, so column
        /// order is free and names match in any casing.
        /// </summary>
        private IDictionary<string, int> ParseHeader(string line)
        {
            var headers = line.Split(';');
            var dic = new Dictionary<string, int>();

            var i = 0;
            foreach (var header in headers)
            {
                // Dictionary.Add throws on a repeated key, so a header naming the same column
                // twice, in any casing, fails the whole upload.
                dic.Add(header.ToLower(), i);
                i++;
            }

            // Only activefrom, activeuntil and plate are required; description, comments, id and
            // zoneschedules are optional and checked per row.
            if (!dic.ContainsKey("activefrom") || !dic.ContainsKey("activeuntil") || !dic.ContainsKey("plate"))
            {
                throw new InvalidDataException();
            }
            return dic;
        }

        private async Task<JsonResponse<List<AuthorizationResource>>> SaveAuthorizations(CancellationToken ct)
        {
            // The claim check comes first, so a caller holding neither Admin nor Authorizations
            // gets no file read and no data written.
            this.RequiresAnyClaim(new[] {"Admin", "Authorizations"});
            // Rows without usable zone schedules fall back to this zone, which is the first from
            // All() that has at least one schedule; without one the import stops before reading
            // the file and returns null.
            var defaultZone = _zoneService.All().Where(z => z.ScheduleIds.Count > 0).FirstOrDefault();
            if (defaultZone == null)
            {
                _logger.Error("Error importing authorizations, there is no zone with schedule defined.");
                return null;
            }
            var file = Request.Files.FirstOrDefault();
            int count = 1;
            if (file != null)
            {
                using (var ms = new MemoryStream())
                {
                    await file.Value.CopyToAsync(ms).ConfigureAwait(false);
                    if (!ct.IsCancellationRequested)
                    {
                        // Rewind after the copy, otherwise the reader would start at the end of
                        // the stream and find no header.
                        ms.Position = 0;
                        var lines = new List<string>();
                        IDictionary<string, int> dict = null;
                        using (var sr = new StreamReader(ms))
                        {
                            // The first line is the header; ParseHeader throws when a required
                            // column is missing, so the request fails rather than importing.
                            dict = ParseHeader(sr.ReadLine());
                            while (sr.Peek() >= 0)
                            {
                                lines.Add(await sr.ReadLineAsync().ConfigureAwait(false));
                            }
                        }

                        if (dict == null)
                        {
                            _logger.Error("Invalid header");
                            return null;
                        }

                        // Select is lazy; the ToArray at the end runs it once, so every line is
                        // parsed before saving starts.
                        var models = lines.Select(line =>
                        {
                            var i = count++;
                            if ((i%100) == 0)
                            {
                                _logger.Trace("Line {0}", count);
                            }
                            try
                            {
                                // Cells are split on ';' with no quoting, so a value containing
                                // ';' shifts the later cells of that row.
                                var split = line.Split(';');
                                // DateTime.Parse uses the server's current culture; a bad date, or
                                // a row such as a blank line with too few cells, throws into the
                                // outer catch and the row is dropped.
                                var model = new Authorization()
                                {
                                    ActiveFrom = DateTime.Parse(split[dict["activefrom"]]),
                                    ActiveUntil = DateTime.Parse(split[dict["activeuntil"]]),
                                    Plate = split[dict["plate"]]
                                };

                                if (dict.ContainsKey("description"))
                                {
                                    model.Description = split[dict["description"]];
                                }
                                if (dict.ContainsKey("comments"))
                                {
                                    model.Comments = split[dict["comments"]];
                                }
                                // A missing or non-numeric id is ignored and leaves Id unset,
                                // which decides below whether the row is added or updated.
                                try
                                {
                                    if (dict.ContainsKey("id"))
                                    {
                                        model.Id = int.Parse(split[dict["id"]]);
                                    }
                                }
                                catch (Exception)
                                {
                                }
                                // The zoneschedules cell holds a JSON list of ZoneSchedulesTag,
                                // and ZoneIds is taken from it with duplicates removed, e.g. tags
                                // for zones 3, 3 and 5 give [3, 5]; bad JSON is swallowed and
                                // handled by the fallback.
                                try
                                {
                                    if (dict.ContainsKey("zoneschedules"))
                                    {
                                        model.ZoneSchedules =
                                            JsonConvert.DeserializeObject<List<ZoneSchedulesTag>>(
                                                split[dict["zoneschedules"]]);
                                        model.ZoneIds =
                                            model.ZoneSchedules.Select(s => s.ZoneId).Distinct().ToList();
                                    }
                                }
                                catch (Exception)
                                {
                                }
                                if (model.ZoneSchedules == null || model.ZoneSchedules.Count == 0 ||
                                    model.ZoneIds == null || model.ZoneIds.Count == 0)
                                {
                                    //not found or invalid: fall back to the default zone and its schedules
                                    model.ZoneSchedules = new List<ZoneSchedulesTag>();
                                    // The schedule ids are copied into a new list, so the model
                                    // does not share the default zone's list.
                                    var l = new List<int>();
                                    l.AddRange(defaultZone.ScheduleIds);
                                    model.ZoneSchedules.Add(new ZoneSchedulesTag()
                                    {
                                        ScheduleIds=  l,
                                        ZoneId = defaultZone.Id
                                    });
                                    model.ZoneIds =
                                        model.ZoneSchedules.Select(s => s.ZoneId).Distinct().ToList();
                                }
                                return model;
                            }
                            catch (Exception e)
                            {
                                // Logs the raw line and yields null, which the Where filters out,
                                // so one bad row does not stop the import.
                                _logger.Error(e, "Error parsing " + line + ".");
                                return null;
                            }
                        }).Where(l => l != null).ToArray();
                        
                        count = 0;
                        var total = models.Count();
                        // Up to 20 rows are saved at once; with the token in ParallelOptions,
                        // Parallel.ForEach throws OperationCanceledException once it is cancelled,
                        // while the check inside only logs.
                        Parallel.ForEach(models, new ParallelOptions() {MaxDegreeOfParallelism = 20, CancellationToken = ct}
                            , s =>
                        {
                            var j = count++;
                            if ((j%100) == 0)
                            {
                                _logger.Info("Import list process: adding {0} / {1}", count, total);
                            }
                            if (ct.IsCancellationRequested)
                            {
                                _logger.Info("Cancel request!");
                            }
                            // An Id of 0 is added as new and any other Id updates an existing
                            // authorization; each call blocks because the loop body is not async.
                            if (s.Id == 0)
                            {
                                _itemService.AddAsync(s).GetAwaiter().GetResult();
                            }
                            else
                            {
                                _itemService.UpdateAsync(s).GetAwaiter().GetResult();
                            }
                        });
                        _logger.Info("Import process finished");
                        // The response lists the parsed models, not records read back from the
                        // service.
                        return models.ToResource().AsResponse();
                    }
                    return null;
                        
                }
            }
            return null;
        }
    }
}
