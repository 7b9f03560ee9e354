/*
 * Takes a semicolon-separated file uploaded for an existing plate list and turns each data line
 * into a ListItem. The header row decides which column holds which field. Items with no id are
 * added through the item service; items with an id are updated. The parsed items are returned as
 * resources. The list service is used only to check that the target list exists.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Nancy;
using Nancy.Responses;
using Nancy.Security;
using NLog;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Nancy.Extensions;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Lists;

namespace Pelrarix.plugin.HelixServer.API.Lists
{
	public class PlateListUploadModule : NancyModule
	{
		private readonly IListItemService _itemService;
		private readonly IPlateListService _listService;
		private readonly Logger _logger;

		/// <summary>
		/// The route accepts only 1 to 10 digits as the list id, so non-numeric ids never reach
		/// SaveList.
		/// </summary>
		public PlateListUploadModule(IAuditService auditService, IPlateListService listService, IListItemService itemService, Logger logger)
			: base("/api/listupload")
		{
			_logger = logger;
			// Inject services
			_listService = listService;
			_itemService = itemService;

			// Routing
			Post["/(?<id>[\\d]{1,10})", true] = async (options, ct) => await SaveList(options.Id, ct);
		}

		/// <summary>
		/// Saves a new list or an edited list. POST to an especific list
		/// Adds the plates there inside from the file.
		/// </summary>
		/// <param name="listId"></param>
		/// <param name="ct">Cancelation</param>
		private async Task<JsonResponse<List<ListItemResource>>> SaveList(int listId, CancellationToken ct)
		{
			// The claim check runs before any lookup or upload read.
			this.RequiresAnyClaim(new[] {"Admin", "Lists", "AdminLists"});
			// Request must contain the list!
			if (_listService.Get(listId) != null)
			{
				// Process list contents!
				var file = Request.Files.FirstOrDefault();
				// Counts parsed lines for the Trace progress message; it is reset to 0 before the
				// insert phase.
				var i = 1;
				if (file != null)
				{
					using (var ms = new MemoryStream())
					{
						// The whole upload is buffered in memory before parsing, so the full file
						// size is held at once.
						await file.Value.CopyToAsync(ms).ConfigureAwait(false);
						if (!ct.IsCancellationRequested)
						{
							// Rewinds the buffer after the copy so the reader starts at the header
							// row.
							ms.Position = 0;
							var lines = new List<string>();
							IDictionary<string, int> dict = null;

							using (var sr = new StreamReader(ms))
							{
								var header = sr.ReadLine();
								dict = ParseHeader(header);
								while (sr.Peek() >= 0)
								{
									var line = await sr.ReadLineAsync().ConfigureAwait(false);
									lines.Add(line);
								}
							}

							// ParseHeader returns null only when the stream has no first line,
							// such as an empty file.
							if (dict == null)
							{
								_logger.Error("Invalid header");
								return null;
							}

							// Parse
							var l = lines.Select(line =>
								{
									var inc = i++;
									if (inc % 100 == 0) _logger.Trace("Line {0}", i);
									try
									{
										// Fields are picked by the column index from the header.
										// For example, the header "Plate;ActiveFrom;ActiveUntil"
										// maps plate to 0, activefrom to 1 and activeuntil to 2.
										var parts = line.Split(';');
										var activeFrom = DateTime.Parse(parts[dict["activefrom"]]);
										var activeUntil = DateTime.Parse(parts[dict["activeuntil"]]);
										var res = new ListItem
										{
											ActiveFrom = activeFrom,
											ActiveUntil = activeUntil,
											Plate = parts[dict["plate"]],
											ListId = listId
										};
										if (dict.ContainsKey("description")) res.Description = parts[dict["description"]];
										if (dict.ContainsKey("comments")) res.Comments = parts[dict["comments"]];
										// A bad hitcount, lastdetection or id value only leaves
										// that field at its default; the line is still imported.
										try
										{
											if (dict.ContainsKey("hitcount")) res.HitCount = int.Parse(parts[dict["hitcount"]]);
										}
										catch (Exception) { }
										try
										{
											if (dict.ContainsKey("lastdetection")) res.LastDetection = DateTime.Parse(parts[dict["lastdetection"]]);
										}
										catch (Exception) { }
										try
										{
											if (dict.ContainsKey("id")) res.Id = int.Parse(parts[dict["id"]]);
										}
										catch (Exception) { }

										return res;
									}
									catch (Exception e)
									{
										// A bad date, or a line with too few columns, ends up
										// here, and that line is logged and dropped.
										_logger.Error(e, "Error parsing " + line + ".");
									}
									return null;
								}).Where(item => item != null)
								.ToArray();

							// Insert/update
							i = 0;
							var total = l.Count();
							// Up to 20 items are written at once. Once the token is cancelled,
							// Parallel.ForEach stops and throws OperationCanceledException.
							var options = new ParallelOptions
							{
								CancellationToken = ct,
								MaxDegreeOfParallelism = 20
							};
							Parallel.ForEach(l, options, s =>
								{
									var inc = i++;
									if (inc % 100 == 0) _logger.Info("Import list process: adding {0} / {1}", i, total);
									if (ct.IsCancellationRequested) _logger.Info("Cancel request!");
									// An id of 0, or a missing or unparsable id column, means a
									// new item.
									if (s.Id == 0)
									{
										// Each async service call is blocked on, because the
										// Parallel.ForEach body is synchronous.
										_itemService.AddAsync(s).GetAwaiter().GetResult();
									}
									else
									{
										_itemService.UpdateAsync(s).GetAwaiter().GetResult();
									}
								});

							_logger.Info("Import process finished");
							return l.ToResource().AsResponse();
						}
						return null;
					}
				}
			}
			throw new ModelNotFoundException(typeof(PlateList), listId);
		}

		private IDictionary<string, int> ParseHeader(string line)
		{
			if (line == null) return null;
			var dict = new Dictionary<string, int>();
			var split = line.Split(';');

			int i = 0;
			foreach (var s in split)
			{
				// Header names are lowercased, so matching is case-insensitive. A repeated column
				// name makes Dictionary.Add throw ArgumentException.
				dict.Add(s.ToLower(), i);
				i++;
			}

			// Only these three columns are required. Description, comments, hitcount,
			// lastdetection and id are optional.
			if (!dict.ContainsKey("activefrom") || !dict.ContainsKey("activeuntil") || !dict.ContainsKey("plate"))
				throw new InvalidDataException();

			return dict;
		}

	}
}
