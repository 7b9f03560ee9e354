/*
 * Serves REST endpoints that link a camera to a set of actuators. Clients speak in camera ids, but
 * the stored link holds a plate reader id. Create and update therefore swap the camera id for that
 * camera's plate reader id before saving. Both reads do the reverse, putting the id of the
 * matching Reader-type camera back before mapping to the resource.
 */
namespace Pelrarix.plugin.HelixServer.API.Actuators
{
    using System.Collections.Generic;
    using System.Linq;
    using System.Threading.Tasks;
    using FluentValidation;
    using Pelrarix.plugin.Actuators;
    using Pelrarix.plugin.HelixServer.Nancy.REST;
    using Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators;
    using Pelrarix.plugin.HelixServer.Services.Audits;
    using Pelrarix.plugin.HelixServer.Services.Cameras;

    /// <summary>
    /// Actuator &lt;-&gt; Camera Rest API module.
    /// </summary>
    public class ActuatorLinkModule : PelrarixRestModule<ActuatorLinkResource>
    {
        private readonly IActuatorPlateReaderService _service;
        private readonly ICameraService _cameraService;

        public ActuatorLinkModule(
            IAuditService auditService,
            ICameraService cameraService,
            IActuatorPlateReaderService service,
            CameraExistsValidator cameraExists,
            ActuatorArrayExistsValidator actuatorExists) : base(auditService)
        {
            this._service = service;
            this._cameraService = cameraService;

            // Get, update, create and delete all require the same "Actuators" claim.
            this.GetClaim.Add("Actuators");
            this.UpdateClaim.Add("Actuators");
            this.CreateClaim.Add("Actuators");
            this.DeleteClaim.Add("Actuators");

            // These delegates hand the private handlers below to the base module, which calls them
            // for each operation.
            this.GetResourceByIdAsync = this.GetById;
            this.CreateResourceAsync = this.CreateRes;
            this.GetResourceAllAsync = this.GetAll;
            this.UpdateResourceAsync = this.UpdateRes;
            this.DeleteResourceAsync = this.DeleteRes;

            // Before create or update, the camera id and the actuator id list are checked by the
            // injected existence validators.
            this.SharedValidator.RuleFor(s => s.CameraId).SetValidator(cameraExists);
            this.SharedValidator.RuleFor(s => s.ActuatorsId).SetValidator(actuatorExists);
        }

        private async Task DeleteRes(int id)
        {
            await this._service.Delete(id).ConfigureAwait(false);
        }

        private async Task<int> CreateRes(ActuatorLinkResource resource)
        {
            var model = resource.ToModel();
            // The stored link is keyed by plate reader, so the camera is looked up and its
            // PlateReaderId replaces the camera id copied by ToModel. For example, camera 7 with
            // PlateReaderId 3 is stored as 3.
            model.PlateReaderId = this._cameraService.Get(resource.CameraId).PlateReaderId;
            var m = await this._service.AddAsync(model).ConfigureAwait(false);
            return m.Id;
        }

        private async Task UpdateRes(ActuatorLinkResource resource)
        {
            var model = resource.ToModel();
            // Same camera-to-plate-reader swap as on create.
            model.PlateReaderId = this._cameraService.Get(resource.CameraId).PlateReaderId;
            await this._service.Update(model).ConfigureAwait(false);
        }

        private async Task<List<ActuatorLinkResource>> GetAll()
        {
            var models = await this._service.GetAll().ConfigureAwait(false);
            var cameras = this._cameraService.All();
            // Each model's PlateReaderId is overwritten with the Id of the Reader-type camera that
            // shares it, so ToResource then emits a camera id as CameraId. First throws if no such
            // camera exists for a link.
            models.ForEach(
                s =>
                s.PlateReaderId =
                cameras.Where(c => c.PlateReaderId == s.PlateReaderId && c.Type == CameraType.Reader)
                .Select(k => k.Id)
                .First());
            return models.ToResource();
        }

        private async Task<ActuatorLinkResource> GetById(int id)
        {
            var model = await this._service.GetByIdAsync(id).ConfigureAwait(false);
            // Single-item form of the reverse lookup in GetAll: it keeps only Reader-type cameras
            // for that plate reader and takes the first one's Id, throwing if none match.
            model.PlateReaderId = this._cameraService.FindByAlprId(model.PlateReaderId)
                .Where(s => s.Type == CameraType.Reader)
                .Select(s => s.Id)
                .First();
            return model.ToResource();
        }
    }
}
