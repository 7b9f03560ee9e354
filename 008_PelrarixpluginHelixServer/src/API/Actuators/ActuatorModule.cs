/*
 * Nancy REST module for actuators. Create, read, update and delete are handed to the base class as
 * async handlers; each converts between ActuatorResource and the Actuator model and calls
 * IActuatorService, and every one of them requires the "Actuators" claim. Two extra GET routes are
 * added. One lists the names of the IController implementations. The other triggers a stored
 * actuator through a controller built from its Type. The validator accepts a Type only if it
 * matches one of those same implementation names.
 */
using System;
using  Nancy;
using Nancy.Responses;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using FluentValidation;
using Pelrarix.plugin.Actuators;
using Pelrarix.plugin.Actuators.Controllers;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Nancy.Extensions;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.REST.Validation;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.Common;

namespace Pelrarix.plugin.HelixServer.API.Actuators
{
    public class ActuatorModule : PelrarixRestModule<ActuatorResource>
    {
        private readonly IActuatorService _actuatorService;
        private readonly IServiceFactory _serviceFactory;
        /// <summary>
        /// Route pattern that captures 1 to 10 digits as id, so "/42/test" matches and "/abc/test"
        /// does not.
        /// </summary>
        private const string ID_ROUTE_TEST = "/(?<id>[\\d]{1,10})/test";

        public ActuatorModule(IAuditService auditService, IActuatorService actuatorService, IServiceFactory serviceFactory) : base(auditService)
        {
            _serviceFactory = serviceFactory;
            _actuatorService = actuatorService;
            
            GetClaim.Add("Actuators");
            CreateClaim.Add("Actuators");
            DeleteClaim.Add("Actuators");
            UpdateClaim.Add("Actuators");

            // The base class consumes these hooks; each handler below only maps between resource
            // and model and delegates to the service.
            GetResourceByIdAsync = GetByIdAsync;
            CreateResourceAsync = CreateActuatorAsync;
            UpdateResourceAsync = UpdateAsync;
            DeleteResourceAsync = DeleteAsync;
            GetResourceAllAsync = GetAllAsync;
            
            Get[ID_ROUTE_TEST] = TestResource;
            Get["/validtypes"] = GetValid;

            // Type passes when an IController implementation has the same name ignoring case, so
            // "relay" matches a class named Relay. Description and IP must not be blank.
            SharedValidator.RuleFor(s => s.Type).Must(s =>
                     _serviceFactory.GetImplementations(typeof(IController)).SingleOrDefault(
                         imp => imp.Name.Equals(s, StringComparison.InvariantCultureIgnoreCase)) != null);
            SharedValidator.RuleFor(s => s.Description).NotBlank();
            SharedValidator.RuleFor(s => s.IP).NotBlank();
        }

        /// <summary>
        /// Returns the IController implementation names sorted alphabetically, which are the same
        /// names the Type rule checks against.
        /// </summary>
        private JsonResponse<List<string>> GetValid(dynamic obj)
        {
            return _serviceFactory.GetImplementations(typeof(IController))
                .Select(s => s.Name)
                .OrderBy(s => s).ToList().AsResponse();
        }

        /// <summary>
        /// Runs synchronously. It blocks on the service to load the actuator, resolves the
        /// controller type by name ignoring case, builds it and calls Trigger. It throws
        /// BadRequestException if the built object is not an IController or if Trigger returns
        /// false, and returns an empty string on success.
        /// </summary>
        private JsonResponse<string> TestResource(dynamic obj)
        { 
            ValidateId(obj.Id);
            var actuator = _actuatorService.GetAsync(obj.Id).GetAwaiter().GetResult();
            // Single throws if no implementation, or more than one, carries the actuator's Type
            // name.
            var controllerType = _serviceFactory.GetImplementations(typeof(IController)).Single(s => s.Name.Equals(actuator.Type, StringComparison.InvariantCultureIgnoreCase));
            var controller = _serviceFactory.Build(controllerType) as IController;
            if (controller == null)
            {
                throw new BadRequestException("Error creating controller");
            }
            if(!controller.Trigger(actuator))
            {
                throw new BadRequestException("Error triggering actuator");
            }
            return string.Empty.AsResponse();
        }

        private async Task<List<ActuatorResource>> GetAllAsync()
        {
            var list = await  _actuatorService.GetAllAsync().ConfigureAwait(false);
            return list.ToResource();
        }

        private async Task DeleteAsync(int id)
        {
            await _actuatorService.DeleteAsync(id).ConfigureAwait(false);
        }

        private async Task UpdateAsync(ActuatorResource resource)
        {
            var model = resource.ToModel();
            await _actuatorService.UpdateAsync(model).ConfigureAwait(false);
        }

        /// <summary>
        /// Returns the Id of the model that AddAsync hands back, not the Id of the incoming
        /// resource.
        /// </summary>
        private async Task<int> CreateActuatorAsync(ActuatorResource resource)
        {
            var model = resource.ToModel();
            var newModel = await _actuatorService.AddAsync(model).ConfigureAwait(false);
            return newModel.Id;
        }

        /// <summary>
        /// A null model from the service maps to a null resource.
        /// </summary>
        private async Task<ActuatorResource> GetByIdAsync(int id)
        {
            var model = await _actuatorService.GetAsync(id).ConfigureAwait(false);
            return model.ToResource();

        }
    }
}
