/*
 * Serves cameras over REST. The constructor registers paged, all, by-id, create, update and delete
 * handlers with the base module. It also sets the claims tied to reads and writes and adds
 * validation rules for incoming resources. Reads are limited by zone: when a request context
 * exists and IsUserAdmin says the caller is not an admin, only cameras whose ZoneId belongs to a
 * zone listing the caller's user id are returned. The paged, all and by-id handlers each apply
 * this limit on their own. CameraResourceMapper copies fields between the Camera model and the
 * resource both ways.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using FluentValidation;
using NLog;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.REST.Validation;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using System.Threading.Tasks;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators;
using Pelrarix.plugin.HelixServer.Services.Authentication;

namespace Pelrarix.plugin.HelixServer.API.Cameras
{
    /// <summary>
    /// Create, update and delete pass straight to the camera service; only the three read handlers
    /// apply the zone limit.
    /// </summary>
    public class CameraModule : PelrarixRestModule<CameraResource>
    {
        private readonly Logger _logger;
        private readonly ICameraService _cameraService;
        private readonly Pelrarix.plugin.HelixServer.Services.Zones.IZoneService _zoneService;

        public CameraModule(Logger logger, ICameraService cameraService, Pelrarix.plugin.HelixServer.Services.Zones.IZoneService zoneService,
            IAuditService auditService, ZoneExistsValidator validZoneValidator) : base(auditService)
        {
            _logger = logger;
            _cameraService = cameraService;
            this._zoneService = zoneService;
            // The paged and write handlers are async, while the all and by-id handlers are
            // synchronous, which is why different base properties are set.
            GetResourcePagedAsync = AllCamerasPagedAsync;
            GetResourceAll = AllCameras;
            GetResourceById = GetCamera;
            CreateResourceAsync = CreateCameraAsync;
            UpdateResourceAsync = UpdateCameraAsync;
            DeleteResourceAsync = DeleteCameraAsync;
            // Reads are tied to five claims, while create, delete and update are tied only to
            // Cameras.
            GetClaim.Add("Basic");
            GetClaim.Add("Cameras");
            GetClaim.Add("Plates");
            GetClaim.Add("Actuators");
            GetClaim.Add("Zones");
            CreateClaim.Add("Cameras");
            DeleteClaim.Add("Cameras");
            UpdateClaim.Add("Cameras");

            SharedValidator.RuleFor(s => s.Name).NotBlank();
            // ZoneId must pass the injected zone-existence validator.
            SharedValidator.RuleFor(s => s.ZoneId).SetValidator(validZoneValidator);
            // RoiId is allowed from 0 to 9 inclusive, so 10 or -1 is rejected; GraceHours may be 0
            // but not negative.
            SharedValidator.RuleFor(s => s.RoiId).InclusiveBetween(0, 9);
            SharedValidator.RuleFor(s => s.GraceHours).GreaterThanOrEqualTo(0);
        }

        /// <summary>
        /// Used by every read handler to decide whether the zone limit applies.
        /// </summary>
        protected override bool IsUserAdmin(global::Nancy.Security.IUserIdentity helix6user)
        {
            Helix6User user = (Helix6User)helix6user;
            // A null identity ends the request with a bad-request error rather than counting as
            // non-admin.
            if (user == null)
            {
                _logger.Error("User is null on admin check");
                throw new BadRequestException();
            }
            if (user.Claims.Contains("Admin"))
                return true;
            // Holding both Cameras and Zones counts as admin; for example, claims {Cameras,
            // Plates} alone return false and that user gets zone-filtered results.
            if (user.Claims.Contains("Cameras") && user.Claims.Contains("Zones"))
                return true;
            return false;
        }

        async Task<PagingResource<CameraResource>> AllCamerasPagedAsync(PagingResource<CameraResource> pagingResource)
        {
            var pagingSpec = new Pelrarix.Core.Datastore.PagingSpec<Camera>()
            {
                Page = pagingResource.Page,
                PageSize = pagingResource.PageSize,
                SortKey = pagingResource.SortKey,
                SortDirection = pagingResource.SortDirection
            };

            // With no request context, no zone limit is added and the page covers all cameras.
            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                int userId = ((Helix6User)Context.CurrentUser).Id;
                // Zone ids are gathered once into an array; a user with no zones gets an empty
                // array and so an empty page.
                var validZones = _zoneService.FindZonesWithUserId(userId).Select(z => z.Id).ToArray();
                // Sets, rather than combines, the filter expression, because the spec built above
                // has none.
                pagingSpec.FilterExpression = (x) => validZones.Contains(x.ZoneId);
            }

            return await this.ApplyToPageAsync(_cameraService.PagedAsync, pagingSpec, CameraResourceMapper.ToResource).ConfigureAwait(false);
        }

        async Task UpdateCameraAsync(CameraResource resource)
        {
            // The model passed to UpdateAsync always carries Active = true, set by ToModel.
            var model = resource.ToModel();
            await _cameraService.UpdateAsync(model).ConfigureAwait(false);
        }

        async Task DeleteCameraAsync(int id)
        {
            await _cameraService.DeleteAsync(id).ConfigureAwait(false);
        }

        async Task<int> CreateCameraAsync(CameraResource resource)
        {
            Camera model = resource.ToModel();
            // The id returned to the caller is taken from the model the service hands back, not
            // from the incoming resource.
            model = await _cameraService.AddAsync(model).ConfigureAwait(false);
            return model.Id;
        }

        CameraResource GetCamera(int id)
        {
            // Loads the camera before the access check, because the check needs its zone.
            var camera = _cameraService.Get(id); 
            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                int userId = ((Helix6User)Context.CurrentUser).Id;
                var zone = camera.Zone.Value;
                // A camera with no zone is treated like one in a foreign zone for non-admins.
                if (zone == null || !zone.UserIds.Contains(userId))
                {
                    // The caller is answered as if the camera did not exist, the same reply as for
                    // a missing id.
                    throw new ModelNotFoundException(typeof(Camera), id);
                }
            }

            return camera.ToResource();
        }

        List<CameraResource> AllCameras()
        {
            // Loads every camera, then narrows the list in memory for non-admins, unlike the paged
            // handler, which passes the filter to the service.
            var cameras = _cameraService.All();

            if (Context != null && !IsUserAdmin(Context.CurrentUser))
            {
                int userId = ((Helix6User)Context.CurrentUser).Id;
                var validZones = _zoneService.FindZonesWithUserId(userId).Select(z => z.Id).ToList();

                cameras = cameras.Where(c => validZones.Contains(c.ZoneId)).ToList();
            }

            return cameras.ToResource();
        }
    }

    /// <summary>
    /// Wire shape of a camera, with Id inherited from RestResource; the mapper keeps it in step
    /// with the Camera model field by field.
    /// </summary>
    public class CameraResource : RestResource
    {
        public string Name { get; set; }
        public int PlateReaderId { get; set; }
        public CameraType Type { get; set; }
        public string Address { get; set; }
        public int ZoneId { get; set; }
        public double? Latitude { get; set; }
        public double? Longitude { get; set; }
        public ReportType ReportType { get; set; }
        public string CapturerId { get; set; }
        public Pelrarix.plugin.HelixServer.Services.Plates.VehicleDirection ExpectedDirection { get; set; }
        public int GraceHours { get; set; }
        public int RoiId { get; set; }
        public string OverlayInfo { get; set; }
        public string SerialNumber { get; set; }
        public string Brand { get; set; }
        public string Model { get; set; }
        public string Remarks { get; set; }
    }

    /// <summary>
    /// A field added to CameraResource or Camera has to be added to both mapping methods, or it is
    /// silently dropped in that direction.
    /// </summary>
    public static class CameraResourceMapper
    {
        public static CameraResource ToResource(this Camera model)
        {
            // A null model maps to null.
            if (model == null)
                return null;
            return new CameraResource()
            {
                Id = model.Id,
                PlateReaderId = model.PlateReaderId,
                Name = model.Name,
                Type = model.Type,
                Address = model.Address,
                Latitude = model.Latitude,
                Longitude = model.Longitude,
                ZoneId = model.ZoneId,
                ReportType = model.ReportType,
                CapturerId = model.CapturerId,
                ExpectedDirection = model.ExpectedDirection,
                GraceHours = model.GraceHours,
                RoiId = model.RoiId,
                OverlayInfo = model.OverlayInfo,
                SerialNumber = model.SerialNumber,
                Brand = model.Brand,
                Model = model.Model,
                Remarks = model.Remarks
            };
        }

        /// <summary>
        /// Apart from Id and the copied fields, Active is always set to true, whatever the stored
        /// camera held.
        /// </summary>
        public static Camera ToModel(this CameraResource resource)
        {
            if (resource == null)
                return null;
            return new Camera()
            {
                Id = resource.Id,
                PlateReaderId = resource.PlateReaderId,
                Name = resource.Name,
                Type = resource.Type,
                Address = resource.Address,
                Latitude = resource.Latitude,
                Longitude = resource.Longitude,
                ZoneId = resource.ZoneId,
                Active = true,
                ReportType = resource.ReportType,
                CapturerId = resource.CapturerId,
                ExpectedDirection = resource.ExpectedDirection,
                GraceHours = resource.GraceHours,
                RoiId = resource.RoiId,
                OverlayInfo = resource.OverlayInfo,
                SerialNumber = resource.SerialNumber,
                Brand = resource.Brand,
                Model = resource.Model,
                Remarks = resource.Remarks
            };
        }

        public static List<CameraResource> ToResource(this IEnumerable<Camera> cameras)
        {
            // Maps each camera on its own, so a null element becomes a null resource.
            return cameras.Select(ToResource).ToList();
        }
    }
}
