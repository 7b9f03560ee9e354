/*
 * Serves plate records over REST through the generic base module: the constructor plugs in the
 * read, page, create, update and delete handlers, registers a ZIP export route, and sets the
 * claims and validation rules. Paged reads build one LINQ filter expression that first limits
 * plates to known cameras and to the zones the caller may see, then adds request filters, and
 * hands it to the plate service. The results are mapped to resources, and for non-admins the
 * blacklist details are cut down to lists the user may see. Updates go through a zone access check
 * and publish change events, and two event handlers turn added and changed plates into resource
 * broadcasts addressed by zone id.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Linq.Expressions;
using System.Threading.Tasks;
using Nancy;
using Nancy.Responses;
using Nancy.Security;
using NLog;
using Pelrarix.Common.Disk;
using Pelrarix.Common.Serializer;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Events;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Managers;
using Pelrarix.plugin.HelixServer.Nancy;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators;
using Pelrarix.plugin.HelixServer.REST.Validation;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Images;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.plugin.HelixServer.Services.Zones;
using FluentValidation;
using FluentValidation.Validators;
using PredicateOperator = LinqKit.PredicateOperator;
using Pelrarix.Common.Extensions;
using Pelrarix.plugin.HelixServer.SignalR;
using Plate = Pelrarix.plugin.HelixServer.Services.Plates.Plate;

namespace Pelrarix.plugin.HelixServer.API.Plates
{
    /// <summary>
    /// Handles the two plate events so that each created or changed plate becomes a broadcast
    /// through the base module's resource-change mechanism.
    /// </summary>
    public class PlateModule : PelrarixDinamicRestModule<PlateResource, Plate>,
        IHandleAsync<PublishPlateChangesEvent>,
        IHandleAsync<PlateAddedEvent>
    {
        #region Dependencies

        private readonly Logger _logger;
        private readonly IPlateService _plateService;
        private readonly IUserService _userService;
        private readonly IZoneService _zoneService;
        private readonly IDiskProvider _diskProvider;
        private readonly ICameraService _cameraService;
        private readonly IPlateManager _plateManager;
        private readonly IResourceExporter _resourceExporter;
        private readonly IEventAggregator _eventAggregator;
        private readonly IPlateListService _listService;
        private readonly IImageService _imageService;
        #endregion

        /// <summary>
        /// The validators and the SignalR broadcaster are used here or passed to the base class; no
        /// field keeps them.
        /// </summary>
        public PlateModule(Logger logger, IPlateManager plateManager, IPlateService plateService, IImageService imageService, IZoneService zoneService,
            ICameraService cameraService, IUserService userService, IDiskProvider diskProvider, IPlateListService listService,
            IResourceExporter resourceExporter, IAuditService auditService, IEventAggregator eventAggregator, OcrCameraExistsValidator cameraValidator,
            OcrImageIsNullOrExistsValidator ocrImageValidator, ImageArrayExistsValidator imageArrayExistsValidator, IBroadcastSignalRMessage signalRBroadcaster) : base(signalRBroadcaster, auditService)
        {
            #region Dependency assignment

            _logger = logger;

            _plateService = plateService;
            _userService = userService;
            _zoneService = zoneService;
            _cameraService = cameraService;
            _plateManager = plateManager;
            _resourceExporter = resourceExporter;
            _eventAggregator = eventAggregator;
            _listService = listService;
            _imageService = imageService;

            _diskProvider = diskProvider;

            #endregion

            // These delegates are the hooks the base REST module calls for each verb; the list-all
            // and delete handlers throw, so only paging, single reads, create and update do work.
            GetResourceAllAsync = GetAllPlatesAsync;
            GetResourcePagedAsync = AllPlatesPagedAsync;
            GetResourceByIdAsync = GetPlateAsync;
            UpdateResourceAsync = UpdatePlateAsync;
            DeleteResourceAsync = DeletePlateAsync;
            CreateResourceAsync = AddPlateAsync;
            GetExport = ExportFilename;

            #region Export

            // Exports the OCR images of the filtered plates as one ZIP. It reuses the paging
            // query, so the zone and camera access rules and any request filters still apply.
            Get["/images.zip", true] = async (options, ct) =>
            {
                // GetClaim is read when a request arrives, so the claims added further down are
                // already present even though they are added after this route is registered.
                this.RequiresAnyClaim(GetClaim);
                var pagingResource = ReadPagingResourceFromRequest();
                // The page is forced to the first one with a size of 1000, so one export holds
                // images from at most 1000 plates whatever page the client asked for.
                pagingResource.Page = 1;
                pagingResource.PageSize = 1000;

                var resource = await AllPlatesPagedAsync(pagingResource).ConfigureAwait(false);
                var file = await GenerateTempImageFile(resource, ExportImageFilename()).ConfigureAwait(false);

                // The stream factory opens the finished temp file only when the response is
                // written. By then GenerateTempImageFile has closed the archive and flushed it.
                return new StreamResponse(() => File.OpenRead(file), "application/zip")
                {
                    StatusCode = HttpStatusCode.OK
                };
            };

            #endregion Export

            // Reading needs either the Basic or the Plates claim (RequiresAnyClaim), while create
            // and update need only Plates.
            UpdateClaim.Add("Plates");
            GetClaim.Add("Basic");
            GetClaim.Add("Plates");
            CreateClaim.Add("Plates");

            // Shared rules run on both create and update, so neither the plate number nor the
            // original plate number may be blank.
            SharedValidator.RuleFor(s => s.PlateNumber).NotBlank();
            SharedValidator.RuleFor(s => s.OriginalPlateNumber).NotBlank();

            // These rules run only on create. They check that the referenced camera and images
            // exist and that confidence is within 0 to 100 inclusive, so both 0 and 100 pass.
            PostValidator.RuleFor(s => s.CameraId).SetValidator(cameraValidator);
            PostValidator.RuleFor(s => s.Confidence).SetValidator(new InclusiveBetweenValidator(0, 100));
            PostValidator.RuleFor(s => s.OcrImageId).SetValidator(ocrImageValidator);
            PostValidator.RuleFor(s => s.EnvImageIds).SetValidator(imageArrayExistsValidator);
        }

        #region Export

        /// <summary>
        /// Writes one JPEG entry for each plate that has a positive OcrImageId, named after the
        /// image id. The archive is written straight to a new file at the given path and that path
        /// is returned.
        /// </summary>
        private async Task<string> GenerateTempImageFile(PagingResource<PlateResource> resource, string filename)
        {
            // FileMode.CreateNew throws if the file already exists; the GUID-based names from
            // ExportImageFilename keep each name new.
            using (var zipToCreate = new FileStream(filename, FileMode.CreateNew))
            {
                using (var zipArchive = new ZipArchive(zipToCreate, ZipArchiveMode.Create))
                {
                    foreach (var plate in resource.Records)
                    {
                        // A plate whose OcrImageId is zero or negative has no OCR image and gets
                        // no entry.
                        if (plate.OcrImageId <= 0) continue;
                        var zipEntry = zipArchive.CreateEntry($"ocrImage-{plate.OcrImageId}.jpg");

                        using (var output = zipEntry.Open())
                        {
                            // An image that cannot be loaded or copied is logged and skipped, so
                            // one bad image does not stop the rest of the export.
                            try
                            {
                                var i = await _imageService.GetAsync(plate.OcrImageId).ConfigureAwait(false);
                                if (!_diskProvider.FileExists(i.Path))
                                {
                                    _logger.Error("File {0} doesn't exist", i.Path);
                                    continue;
                                }
                                _logger.Trace("Adding to zipfile {0}", i.Path);

                                using (var input = _diskProvider.OpenReadStream(i.Path))
                                {
                                    await input.CopyToAsync(output).ConfigureAwait(false);
                                }
                            }
                            catch (ModelNotFoundException)
                            {
                                _logger.Error("Image {0} not found while exporting plate {1}", plate.OcrImageId, plate.Id);
                            }
                            catch (Exception ex)
                            {
                                _logger.Error(ex, "Error while exporting image");
                            }
                        }
                    }
                }
            }

            return await Task.FromResult(filename).ConfigureAwait(false);
        }

        private string ExportImageFilename()
        {
            // Gives a unique temp path such as <temp>/<guid>.zip, so concurrent exports do not
            // collide on the CreateNew file mode.
            return Path.Combine(_resourceExporter.GetTempFolder(), $"{Guid.NewGuid().ToString()}.zip");
        }

        /// <summary>
        /// Passed to the base class as GetExport. It builds the same kind of unique temp path, with
        /// a .csv extension.
        /// </summary>
        private string ExportFilename()
        {
            return Path.Combine(_resourceExporter.GetTempFolder(), $"{Guid.NewGuid().ToString()}.csv");
        }

        #endregion Export

        #region REST Interface

        private Task<List<PlateResource>> GetAllPlatesAsync()
        {
            // Listing every plate is refused by throwing; clients must use the paged endpoint,
            // which applies the access filters.
            throw new ModelGetAllNotAllowedException(typeof(Plate), "Listing all plates is forbidden");
        }

        /// <summary>
        /// Storing is delegated to the plate manager. A null result is turned into a
        /// create-not-allowed error, and on success the new id goes back to the base module.
        /// </summary>
        private async Task<int> AddPlateAsync(PlateResource resource)
        {
            var newPlate = await _plateManager.StorePlate(resource).ConfigureAwait(false);
            if (newPlate == null)
            {
                throw new ModelCreateNotAllowedException(typeof(Plate), $"Error creating new plate");
            }
            return newPlate.Id;
        }

        /// <summary>
        /// Builds the filter in layers that are ANDed together: the OR of all known camera ids,
        /// then the OR of the zones the caller may see, then each request filter. With cameras 3
        /// and 5, visible zone 1 and a speed filter of 80, the result is (CameraId==3 ||
        /// CameraId==5) &amp;&amp; (ZoneId==1) &amp;&amp; Speed&gt;=80.
        /// </summary>
        private async Task<PagingResource<PlateResource>> AllPlatesPagedAsync(PagingResource<PlateResource> pagingResource)
        {
            var pagingSpec = new PagingSpec<Plate>
            {
                Page = pagingResource.Page,
                PageSize = pagingResource.PageSize,
                SortKey = pagingResource.SortKey,
                SortDirection = pagingResource.SortDirection,
                TotalRecords = pagingResource.TotalRecords
            };

            // With no cameras configured, no plate can match, so an empty page is returned without
            // querying the plate service.
            var cameraIds = _cameraService.All().Select(x => x.Id).ToArray();

            if (cameraIds.Count() == 0)
            {
                pagingSpec.TotalRecords = 0;
                pagingSpec.Records = new List<Plate>();
                // The empty result goes through the synchronous ApplyToPage with a function that
                // returns the spec unchanged, so the page number, size and sort are still echoed
                // back.
                return ApplyToPage(x => pagingSpec, pagingSpec, PlateResourceMapper.ToResource);
            }

            Expression<Func<Plate, bool>> filterExpression = null;
            // Since C# 5, each foreach iteration has its own variable, so every lambda captures
            // its own camera id rather than the last one.
            foreach (var cameraId in cameraIds)
            {
                filterExpression = AddExpression(filterExpression, x => x.CameraId == cameraId, PredicateOperator.Or);
            }
            
            pagingSpec.FilterExpression = filterExpression;

            List<Zone> validZones = null;

            // A missing Context counts as unrestricted and gets all zones, the same as an admin.
            // Non-admins see only the zones linked to their user id.
            if (Context != null && !IsUserAdmin(Context.CurrentUser)) // Access control
            {
                var currentUser = (Helix6User)Context.CurrentUser;
                validZones = _zoneService.FindZonesWithUserId(currentUser.Id);
            }
            else
            {
                validZones = _zoneService.All();
            }

            // A user with no zones, or a system with none, gets an empty page without querying the
            // plate service.
            if (validZones.Count == 0)
            {
                pagingSpec.TotalRecords = 0;
                pagingSpec.Records = new List<Plate>();
                return ApplyToPage(x => pagingSpec, pagingSpec, PlateResourceMapper.ToResource);
            }

            Expression<Func<Plate, bool>> validZonesExpression = null;

            var validZoneIds = validZones.Select(z => z.Id).ToArray();
            foreach (var validZone in validZoneIds)
            {
                validZonesExpression = AddExpression(validZonesExpression, x => x.ZoneId == validZone, PredicateOperator.Or);
            }

            // The zone OR-group is ANDed onto the camera OR-group, so a plate must match one
            // allowed camera and one allowed zone.
            pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, validZonesExpression, PredicateOperator.And);

            // FilterKey and FilterValue are serialized lists of strings that are read in pairs by
            // position. Each value is itself serialized and is parsed to the type its key needs.
            if (pagingResource.FilterKey?.Length > 0)
            {
                var filterKeys = pagingResource.FilterKey.Deserialize<List<string>>().ToArray();
                var filterValues = pagingResource.FilterValue.Deserialize<List<string>>().ToArray();
                // Key and value lists of different lengths cannot be paired, so the request gets
                // an empty page instead of a partial filter.
                if (filterKeys.Length != filterValues.Length)
                {
                    pagingSpec.TotalRecords = 0;
                    pagingSpec.Records = new List<Plate>();
                    return ApplyToPage(x => pagingSpec, pagingSpec, PlateResourceMapper.ToResource);
                }

                for (var i = 0; i < filterKeys.Length; i++)
                {
                    var filterKey = filterKeys[i];
                    var filterValue = filterValues[i];

                    // A value that fails to parse for its key is logged and that filter is
                    // dropped. The filters already added and the ones after it still apply.
                    try
                    {
                        // Keys that match no case are ignored silently.
                        switch (filterKey)
                        {
                            case "vehicleMaker":
                                var vehicleMaker = filterValue.Deserialize();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.VehicleMaker.Contains(vehicleMaker), PredicateOperator.And);
                                break;

                            case "vehicleModel":
                                var vehicleModel = filterValue.Deserialize();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.VehicleModel.Contains(vehicleModel), PredicateOperator.And);
                                break;

                            case "vehicleColor":
                                var vehicleColor = filterValue.Deserialize();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.VehicleColor.Contains(vehicleColor), PredicateOperator.And);
                                break;
                            case "speed":
                                // speed, crosstime and the min bounds are lower limits (>=);
                                // dateTo and the max bounds are upper limits (<=). Sending both a
                                // min and a max key gives a range.
                                var speedValue = filterValue.Deserialize<int>();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Speed >= speedValue, PredicateOperator.And);
                                break;

                            case "capturerId":
                                var capturerId = filterValue.Deserialize();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.CapturerId.Contains(capturerId), PredicateOperator.And);
                                break;

                            case "capturerType":
                                var capturerType = filterValue.Deserialize();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.CapturerType == capturerType, PredicateOperator.And);
                                break;

                            case "plateId":
                                var intValue = filterValue.Deserialize<int>();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Id == intValue, PredicateOperator.And);
                                break;

                            case "dateFrom":
                                // The parsed dates are converted to UTC before they are compared
                                // with TakenOn.
                                var dateFrom = filterValue.Deserialize<DateTime>().ToUniversalTime();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.TakenOn >= dateFrom, PredicateOperator.And);
                                break;

                            case "dateTo":
                                var dateTo = filterValue.Deserialize<DateTime>().ToUniversalTime();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.TakenOn <= dateTo, PredicateOperator.And);
                                break;

                            case "camera":

                                var cameraId = filterValue.Deserialize<int>();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.CameraId == cameraId, PredicateOperator.And);
                                break;

                            case "country":
                                var country = filterValue.Deserialize();

                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Country == country, PredicateOperator.And);
                                break;

                            case "direction":
                                var direction = filterValue.Deserialize<VehicleDirection>();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Direction == direction, PredicateOperator.And);
                                break;

                            case "plate":
                                var plate = filterValue.Deserialize();
                                // The client wildcards * and ? become the SQL LIKE wildcards % and
                                // _. For example, AB*12 becomes AB%12 and uses StrictContains,
                                // while AB12 has no wildcard, stays equal and uses a plain
                                // Contains.
                                var newPlate = plate.Replace("*", "%").Replace("?", "_");

                                // Replace does not change letter case, so this comparison is equal
                                // only when the value had no * or ?.
                                if (plate.Equals(newPlate, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.PlateNumber.Contains(plate), PredicateOperator.And);
                                }
                                else
                                {
                                    pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.PlateNumber.StrictContains(newPlate), PredicateOperator.And);
                                }
                                break;

                            case "status":
                                var status = filterValue.Deserialize<VehicleStatus>();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Status == status, PredicateOperator.And);
                                break;

                            // Matches the chosen zone and every zone that GetAllChildZones returns
                            // for it. This group is still ANDed with the access-controlled zone
                            // group built above, so it cannot widen what the user may see.
                            case "zone": // Zone + its childs
                                var zoneId = filterValue.Deserialize<int>();
                                var zoneIds = _zoneService.GetAllChildZones(zoneId)
                                    .Select(z => z.Id).ToArray();

                                // The group starts from the chosen zone itself, and each child id
                                // is ORed onto it.
                                Expression<Func<Plate, bool>> zoneIdExpression = x => x.ZoneId == zoneId;
                                foreach (var validZone in zoneIds)
                                {
                                    zoneIdExpression = AddExpression(zoneIdExpression, x => x.ZoneId == validZone, PredicateOperator.Or);
                                }

                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, zoneIdExpression, PredicateOperator.And);
                                break;

                            case "alarm":
                                var isAlarm = filterValue.Deserialize<bool>();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.IsAlarm == isAlarm, PredicateOperator.And);
                                break;

                            case "exit":
                                var hasExit = filterValue.Deserialize<bool>();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.HasExit == hasExit, PredicateOperator.And);
                                break;

                            case "crosstime":
                                var crosstime = filterValue.Deserialize<double>();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.CrossTime >= crosstime, PredicateOperator.And);
                                break;

                            case "minlatitude":
                                var minlatitude = filterValue.Deserialize<double>();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Latitude >= minlatitude, PredicateOperator.And);
                                break;

                            case "maxlatitude":
                                var maxlatitude = filterValue.Deserialize<double>();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Latitude <= maxlatitude, PredicateOperator.And);
                                break;

                            case "minlongitude":
                                var minlongitude = filterValue.Deserialize<double>();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Longitude >= minlongitude, PredicateOperator.And);
                                break;

                            case "maxlongitude":
                                var maxlongitude = filterValue.Deserialize<double>();
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.Longitude <= maxlongitude, PredicateOperator.And);
                                break;

                            case "list":
                                var listId = filterValue.Deserialize<int>();

                                // A non-admin who is not among the list's users gets an empty page
                                // at once, and no later filter pairs are processed.
                                if (Context != null && !IsUserAdmin(Context.CurrentUser))
                                {
                                    var userPLate = (Helix6User)Context.CurrentUser;
                                    var list = _listService.Get(listId);
                                    if (!list.UserIds.Contains(userPLate.Id))
                                    {
                                        pagingSpec.TotalRecords = 0;
                                        pagingSpec.Records = new List<Plate>();
                                        return ApplyToPage(x => pagingSpec, pagingSpec, PlateResourceMapper.ToResource);
                                    }
                                }
                                // Keeps plates whose AlarmListIds include the requested list.
                                pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.AlarmListIds.Contains(listId), PredicateOperator.And);
                                break;
                        }
                    }
                    catch (Exception ex)
                    {
                        _logger.Error(ex, "Error parsing " + filterKey + ", " + filterValue);
                    }
                }
            }

            // Only this final call queries the plate service with the combined filter. Every
            // earlier exit returns an empty page without a query.
            return await ApplyToPageAsync(_plateService.PagedAsync, pagingSpec, PlateResourceMapper.ToResource, Context).ConfigureAwait(false);
        }

        /// <summary>
        /// Runs the query function, maps each plate to a resource, and fills in camera names. A
        /// missing Context gets the full admin-style mapping.
        /// </summary>
        protected async Task<PagingResource<PlateResource>> ApplyToPageAsync(Func<PagingSpec<Plate>, Task<PagingSpec<Plate>>> function,
            PagingSpec<Plate> pagingSpec, Converter<Plate, PlateResource> mapper, NancyContext Context)
        {
            pagingSpec = await function(pagingSpec).ConfigureAwait(false);

            var list = new List<PlateResource>();

            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                var userId = ((Helix6User)Context.CurrentUser).Id;

                // Only the ids of blacklist-type lists that the user is allowed to see are used to
                // trim each plate's alarm lists.
                var allowedLists = _listService.FindByAllowedUser(userId)
                   .Where(s => s.Type == ListType.Blacklist).Select(s => s.Id).ToList();

                foreach (var plate in pagingSpec.Records)
                {
                    var pr = PlateResourceMapper.ToResource(plate);
                    // For blacklist alarms the list ids are cut down to the visible ones. With
                    // plate lists [2, 7] and allowed [7, 9] the result is [7] and the alarm stays
                    // set; with allowed [9] the result is empty and BlacklistAlarm becomes false.
                    if (plate.BlacklistAlarm)
                    {
                        pr.AlarmListIds = plate.AlarmListIds.Intersect(allowedLists).ToList();
                        pr.BlacklistAlarm = pr.AlarmListIds.Count > 0;
                    }
                    // IsAlarm is recomputed after the trimming, so a plate whose only alarm came
                    // from hidden lists is no longer marked as an alarm.
                    pr.IsAlarm = pr.HasAnAlarm();

                    list.Add(pr);
                }
            }
            else
            {
                list = pagingSpec.Records.ConvertAll(mapper);
            }

            var pages = new PagingResource<PlateResource>
            {
                Page = pagingSpec.Page,
                PageSize = pagingSpec.PageSize,
                SortDirection = pagingSpec.SortDirection,
                SortKey = pagingSpec.SortKey,
                TotalRecords = pagingSpec.TotalRecords,
                Records = list
            };

            // Cameras are loaded once per page, and each record takes its name from the camera
            // with a matching id.
            var cameras = _cameraService.All();
            pages.Records.ForEach(s => s.CameraName = cameras.Where(c => c.Id == s.CameraId).SingleOrDefault().Name);

            return pages;
        }

        /// <summary>
        /// Applies a client edit to the seven editable fields, but only when the caller may see the
        /// plate's zone and at least one field really differs. After saving it publishes change
        /// events.
        /// </summary>
        private async Task UpdatePlateAsync(PlateResource resource)
        {
            var p = await _plateService.GetAsync(resource.Id).ConfigureAwait(false);
            var currentPlate = p;

            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                var user = (Helix6User)Context.CurrentUser;
                var zone = _zoneService.Get(currentPlate.ZoneId);
                // A plate in a zone the user may not see is reported as not found, so the reply
                // does not show that the plate exists.
                if (!zone.UserIds.Contains(user.Id))
                {
                    throw new ModelNotFoundException(typeof(Plate), resource.Id);
                }
            }

            // The comparison ignores case, so changing only the letter case of a plate number does
            // not count as a number change.
            var changePlateNumber = !currentPlate.PlateNumber.Equals(resource.PlateNumber,
                StringComparison.InvariantCultureIgnoreCase);

            // check is true when nothing differs under these case-insensitive comparisons. An
            // update that changes only letter case in these fields is then not saved.
            var check = !changePlateNumber &&
                        currentPlate.Confidence == resource.Confidence &&
                        currentPlate.Country.Equals(resource.Country, StringComparison.InvariantCultureIgnoreCase) &&

                        currentPlate.Direction == resource.Direction &&

                        currentPlate.VehicleModel.Equals(resource.VehicleModel, StringComparison.InvariantCultureIgnoreCase) &&
                        currentPlate.VehicleColor.Equals(resource.VehicleColor, StringComparison.InvariantCultureIgnoreCase) &&
                        currentPlate.VehicleMaker.Equals(resource.VehicleMaker, StringComparison.InvariantCultureIgnoreCase);

            if (changePlateNumber)
            {
                // Changing the number of a Confirmed or Exported plate is refused, but its other
                // fields can still be edited.
                if (currentPlate.Status == VehicleStatus.Confirmed ||
                    currentPlate.Status == VehicleStatus.Exported)
                {
                    throw new ModelUpdateNotAllowedException(typeof(Plate), currentPlate.Id, "Can't modify a plate confirmed or exported");
                }
            }

            // An edit with no changes returns here, before any save and before any event.
            if (check) return;

            // The plate is read again before the fields below are assigned. This copy is passed as
            // the old state to PlateNumberModifiedEvent.
            var op = await _plateService.GetAsync(resource.Id).ConfigureAwait(false);
            var oldPlate = op;

            currentPlate.PlateNumber = resource.PlateNumber;
            currentPlate.Confidence = resource.Confidence;
            currentPlate.Country = resource.Country;
            currentPlate.Direction = resource.Direction;

            currentPlate.VehicleMaker = resource.VehicleMaker;
            currentPlate.VehicleColor = resource.VehicleColor;
            currentPlate.VehicleModel = resource.VehicleModel;

            // The service result replaces currentPlate, so the events below carry the stored plate
            // and its ZoneId.
            var p2 = await _plateService.UpdateAsync(currentPlate).ConfigureAwait(false);
            currentPlate = p2;

            if (changePlateNumber)
            {
                // The number-change event goes out only when the plate number itself changed.
                _eventAggregator.PublishEvent(new PlateNumberModifiedEvent(oldPlate, currentPlate));
            }

            // This event goes out after every saved update. This class's HandleAsync for the event
            // type turns it into an Updated broadcast for the plate's zone.
            _eventAggregator.PublishEvent(new PublishPlateChangesEvent(currentPlate.Id, currentPlate.ZoneId));
        }

        private Task DeletePlateAsync(int id)
        {
            // Deletion is always refused with an exception.
            throw new ModelDeleteNotAllowedException(typeof(Plate), id, "Delete is not allowed.");
        }

        /// <summary>
        /// Loads one plate and hides it from non-admins outside its zone. It fills in the camera
        /// name and trims the blacklist details in the same way as ApplyToPageAsync.
        /// </summary>
        private async Task<PlateResource> GetPlateAsync(int id)
        {
            var r = await _plateService.GetAsync(id).ConfigureAwait(false);
            var plate = r;
            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                var user = (Helix6User)Context.CurrentUser;
                var zone = _zoneService.Get(plate.ZoneId);
                // As in UpdatePlateAsync, a plate the user may not see is reported as not found.
                if (!zone.UserIds.Contains(user.Id))
                {
                    throw new ModelNotFoundException(typeof(Plate), id);
                }
            }

            var resource = PlateResourceMapper.ToResource(plate);

            resource.CameraName = _cameraService.Get(plate.CameraId).Name;

            // The trimming runs only for blacklist alarms and only for non-admin callers. Everyone
            // else gets AlarmListIds exactly as stored.
            if (plate.BlacklistAlarm && Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                var userId = ((Helix6User)Context.CurrentUser).Id;

                var allowedLists = _listService.FindByAllowedUser(userId)
                    .Where(s => s.Type == ListType.Blacklist).Select(s => s.Id).ToList();

                resource.AlarmListIds = plate.AlarmListIds.Intersect(allowedLists).ToList();
                resource.BlacklistAlarm = resource.AlarmListIds.Count > 0;
            }

            // IsAlarm is recomputed from the possibly trimmed resource, as in the paged path.
            resource.IsAlarm = resource.HasAnAlarm();
            return resource;
        }

        #endregion REST Interface

        #region Event Aggregator

        /// <summary>
        /// A newly added plate is broadcast as Created. The plate's zone id is the only entry in
        /// the string list passed to the broadcast.
        /// </summary>
        public async Task HandleAsync(PlateAddedEvent message)
        {
            await BroadcastResourceChangeAsync(ModelAction.Created, message.Plate.Id, new List<string> { message.Plate.ZoneId.ToString() }).ConfigureAwait(false);
        }

        /// <summary>
        /// Relays the event from UpdatePlateAsync as an Updated broadcast, passing the zone id as
        /// the only entry in the string list.
        /// </summary>
        public async Task HandleAsync(PublishPlateChangesEvent message)
        {
            await BroadcastResourceChangeAsync(ModelAction.Updated, message.PlateId, new List<string> { message.ZoneId.ToString() }).ConfigureAwait(false);
        }

        #endregion Event Aggregator
    }
}
