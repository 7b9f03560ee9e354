/*
 * Exposes aforo records over REST by handing validation rules, required claims and CRUD handlers
 * to the PelrarixDinamicRestModule base, which is expected to call them. Create, update and delete
 * each persist through IAforoService first and then broadcast the change through the base class's
 * SignalR support. Reads convert service models with AforoResourceMapper and do not broadcast. The
 * module also handles PublishAforoChangesEvent, re-broadcasting an update for one aforo and
 * passing its zone id as a one-element string list.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using FluentValidation;
using NLog;
using Pelrarix.Core.Datastore.Events;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators;
using Pelrarix.plugin.HelixServer.REST.Validation;
using Pelrarix.plugin.HelixServer.Services.Aforos;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.SignalR;

namespace Pelrarix.plugin.HelixServer.API.Aforos
{
    /// <inheritdoc />
    public class AforoModule : PelrarixDinamicRestModule<AforoResource,Aforo>,IHandleAsync<PublishAforoChangesEvent>
    {
        private readonly IAforoService _aforoService;
        private readonly Logger _logger;

        /// <inheritdoc />
        public AforoModule(
            IAforoService aforoService,
            IAuditService auditService,
            Logger logger,
            CameraArrayExistsValidator cameraValidator,
            IBroadcastSignalRMessage signalRBroadcaster)
            : base(signalRBroadcaster, auditService)
        {
            _aforoService = aforoService;
            _logger = logger;

            SharedValidator.RuleFor(s => s.Name).NotBlank();
            SharedValidator.RuleFor(s => s.ResetTime).NotNull();
            // StopOnFirstFailure makes the camera existence check run only after
            // NotEmptyCollection has passed, so an empty list reports one error, not two.
            SharedValidator.RuleFor(s => s.EntranceCameraIds).Cascade(CascadeMode.StopOnFirstFailure).NotEmptyCollection().SetValidator(cameraValidator);
            SharedValidator.RuleFor(s => s.ExitCameraIds).Cascade(CascadeMode.StopOnFirstFailure).NotEmptyCollection().SetValidator(cameraValidator);

            // 60*24 = 1440, so MaxMinutesInZone must lie in 1..1440, which is one day of minutes.
            SharedValidator.RuleFor(s => s.MaxMinutesInZone).Cascade(CascadeMode.StopOnFirstFailure).GreaterThanOrEqualTo(1).LessThanOrEqualTo(60*24);
            // 60*60*24*30 = 2,592,000, so MaxSearchTime must lie in 1..2,592,000.
            SharedValidator.RuleFor(s => s.MaxSearchTime).Cascade(CascadeMode.StopOnFirstFailure).GreaterThanOrEqualTo(1).LessThanOrEqualTo(60 * 60 * 24 *30);
            
            // Reads register two claims, "Basic" and "Zones", while create, delete and update
            // register only "Zones".
            GetClaim.Add("Basic");
            GetClaim.Add("Zones");
            
            CreateClaim.Add("Zones");
            
            DeleteClaim.Add("Zones");

            UpdateClaim.Add("Zones");


            // The base module calls these delegates for its routes. GetSingle is not wired here.
            GetResourceByIdAsync = GetSingleAsync;
            GetResourceAll = GetAll;
            UpdateResourceAsync = UpdateAforoAsync;
            CreateResourceAsync = CreateAforoAsync;
            DeleteResourceAsync = DeleteAforoAsync;
        }

        private async Task<int> CreateAforoAsync(AforoResource resource)
        {
            var model = resource.ToModel();
            // The id is read from the aforo the service returns, so a new record's id is the one
            // assigned when it is stored.
            var aforo = await _aforoService.AddAsync(model).ConfigureAwait(false);
            var id = aforo.Id;
            // Broadcasting only after AddAsync completes means listeners are told of an insert
            // that is already stored; a failed add throws before any broadcast.
            await BroadcastResourceChangeAsync(ModelAction.Insert, id,null).ConfigureAwait(false);
            return id;
        }

        private async Task DeleteAforoAsync(int id)
        {
            await _aforoService.DeleteAsync(id).ConfigureAwait(false);
            // This overload gets no id, so listeners learn only that a delete happened, not which
            // aforo it removed.
            await BroadcastResourceChange(ModelAction.Delete).ConfigureAwait(false);
        }

        private async Task UpdateAforoAsync(AforoResource resource)
        {
            var model = resource.ToModel();            
            await _aforoService.UpdateAsync(model).ConfigureAwait(false);
            // The id broadcast is the one the client sent in the resource.
            await BroadcastResourceChangeAsync(ModelAction.Update, model.Id,null).ConfigureAwait(false);
        }

        private List<AforoResource> GetAll()
        {
            return _aforoService.All().ToResource();
        }

        private AforoResource GetSingle(int id)
        {
            return _aforoService.Get(id).ToResource();
        }

        private Task<AforoResource> GetSingleAsync(int id)
        {
            // The lookup runs synchronously and is wrapped in a completed task; if Get returns
            // null, ToResource gives null.
            return Task.FromResult(_aforoService.Get(id).ToResource());
        }

        public async Task HandleAsync(PublishAforoChangesEvent message)
        {
            // The zone id is converted to a string before it goes into the list given to the
            // broadcast.
            var connection = new List<string> { message.ZoneId.ToString() };
            await BroadcastResourceChangeAsync(ModelAction.Update, message.AforoId, connection).ConfigureAwait(false);           
        }
    }
}
