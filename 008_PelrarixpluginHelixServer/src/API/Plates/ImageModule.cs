/*
 * Exposes image records through the REST base module. The constructor plugs get-by-id, paged
 * listing, update and create handlers into the base class's delegate properties, and wires
 * list-all and delete to handlers that always throw. Creating an image stores it, marks it as an
 * environment shot from its camera's type and, when it names a plate, links its id into that
 * plate. Paged listing turns JSON-encoded filter keys and values into a plate filter before
 * querying the image service.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using FluentValidation;
using Nancy.ModelBinding;
using NLog;
using Pelrarix.Common.Serializer;
using Pelrarix.Core.Datastore;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation;
using Pelrarix.plugin.HelixServer.Nancy.REST.Validation.ExistValidators;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Images;
using Pelrarix.plugin.HelixServer.Services.Plates;

namespace Pelrarix.plugin.HelixServer.API.Plates
{
	/// <summary>
	/// default module to serve image requests
	/// </summary>
	public class ImageModule : PelrarixRestModule<ImageResource>
	{
		private readonly IImageService _imageService;

		private readonly Logger _logger;

		private readonly ICameraService _cameraService;

		private readonly IPlateService _plateService;

		/// <summary>
		/// instantiate it
		/// </summary>
		/// <param name="imageService"></param>
		/// <param name="cameraService"></param>
		/// <param name="auditService"></param>
		/// <param name="plateService"></param>
		/// <param name="imageValidator"></param>
		/// <param name="cameraValidator"></param>
		/// <param name="plateValidator"></param>
		/// <param name="logger"></param>
		public ImageModule(IImageService imageService, ICameraService cameraService, IPlateService plateService,
			IAuditService auditService,
			PlateReaderIdMatchValidator imageValidator,
			CameraExistsValidator cameraValidator,
			PlateIsNullOrExistsValidator plateValidator,
			Logger logger)
			: base(auditService)
		{
			_logger = logger;
			_imageService = imageService;
			_cameraService = cameraService;
			_plateService = plateService;

			// bind the resource functions //
			GetResourceByIdAsync = GetImageAsync;
			// The handlers are attached as delegates of the base module rather than registered as
			// routes here.
			GetResourcePagedAsync = GetAllImagesPagedAsync;
			UpdateResourceAsync = UpdateImageAsync;
			DeleteResourceAsync = DeleteImageAsync;
			GetResourceAllAsync = GetAllAsync;
			CreateResourceAsync = CreateImageAsync;

			// Get lists both the "Basic" and "Plates" claims, while update and create list only
			// "Plates". No claim is added for delete, whose handler always throws.
			GetClaim.Add("Basic");
			GetClaim.Add("Plates");
			UpdateClaim.Add("Plates");
			CreateClaim.Add("Plates");

			// Posted resources are validated in three ways: the camera id and the plate id each by
			// their own validator, and the whole resource by the plate reader id match validator.
			PostValidator.RuleFor(s => s.CameraId).SetValidator(cameraValidator);
			PostValidator.RuleFor(s => s.PlateId).SetValidator(plateValidator);
			PostValidator.RuleFor(s => s).SetValidator(imageValidator);
		}

		/// <summary>
		/// Create a new image item
		/// </summary>
		/// <param name="resource"></param>
		/// <returns></returns>
		private async Task<int> CreateImageAsync(ImageResource resource)
		{
			var model = resource.ToModel();

			// set the isenvironment property //
			var camera = _cameraService.Get(model.CameraId);
			// The environment flag comes from the camera's type and is not taken from the posted
			// resource.
			model.IsEnvironment = camera.Type == CameraType.Environment;

			// The returned model is kept because its Id is what gets linked into the plate and
			// returned to the caller.
			model = await _imageService.AddAsync(model).ConfigureAwait(false);

			// A PlateId of zero or less means the image belongs to no plate, so no plate is loaded
			// or updated.
			if (model.PlateId > 0)
			{
				// add image to plate
				var plate = await _plateService.GetAsync(model.PlateId).ConfigureAwait(false);
				// Environment images accumulate in the plate's list, whereas a non-environment
				// image replaces whatever OcrImageId the plate held. For example, a plate pointing
				// at OCR image 7 that receives image 12 ends up pointing only at 12.
				if (model.IsEnvironment)
				{
					plate.EnvImageIds.Add(model.Id);
				}
				else
				{
					plate.OcrImageId = model.Id;
				}
				await _plateService.UpdateImagesAsync(plate).ConfigureAwait(false);
			}
			return model.Id;
		}

		private Task<List<ImageResource>> GetAllAsync()
		{
			throw new ModelGetAllNotAllowedException(typeof (Image), "Listing all elements is forbidden");
		}

		private Task DeleteImageAsync(int id)
		{
			throw new ModelDeleteNotAllowedException(typeof (Image), id, "Delete images is forbidden");
		}

		/// <summary>
		/// Only the Protected flag is taken from the request. Every other field keeps its stored
		/// value, so this path cannot change the camera, plate or timestamp.
		/// </summary>
		private async Task UpdateImageAsync(ImageResource image)
		{
			var old = await _imageService.GetAsync(image.Id).ConfigureAwait(false);
			old.Protected = image.Protected;
			await _imageService.UpdateAsync(old).ConfigureAwait(false);
		}

		private async Task<PagingResource<ImageResource>> GetAllImagesPagedAsync(PagingResource<ImageResource> pagingResource)
		{
			var pagingSpec = new PagingSpec<Image>
			{
				Page = pagingResource.Page,
				PageSize = pagingResource.PageSize,
				SortKey = pagingResource.SortKey,
				SortDirection = pagingResource.SortDirection
			};

			// FilterKey and FilterValue each hold a JSON array of strings, paired by position. For
			// example, keys ["plateId"] with values ["42"] restrict the page to images of plate
			// 42.
			if (pagingResource.FilterKey != null && pagingResource.FilterKey.Length > 0)
			{
				var keys = Json.Deserialize<List<string>>(pagingResource.FilterKey).ToArray();
				var values = Json.Deserialize<List<string>>(pagingResource.FilterValue).ToArray();
				// When keys and values cannot be paired, the result is an empty page with zero
				// records and the service is not queried.
				if (keys.Length != values.Length)
				{
					pagingSpec.TotalRecords = 0;
					pagingSpec.Records = new List<Image>();
					return ApplyToPage(x =>
					{
						return pagingSpec;

					}, pagingSpec, ImageResourceMapper.ToResource);
				}

				for (var i = 0; i < keys.Length; i++)
				{
					var key = keys[i];
					var value = values[i];
					try
					{
						// Only the plateId key is applied and any other key is skipped. Each
						// condition is ANDed onto the expression built so far.
						if(key == "plateId")
						{
							var pId = Json.Deserialize<int>(value);
							pagingSpec.FilterExpression = AddExpression(pagingSpec.FilterExpression, x => x.PlateId == pId, LinqKit.PredicateOperator.And);
						}
					}
					catch (System.Exception e)
					{
						// A value that fails to parse is logged and its condition dropped, so the
						// query still runs with whatever filters did parse.
						_logger.Error(e, "Error parsing argument");
					}
				}
			}
			return await ApplyToPageAsync(_imageService.PagedAsync,
				pagingSpec, ImageResourceMapper.ToResource).ConfigureAwait(false);
		}

		private async Task<ImageResource> GetImageAsync(int id)
		{
			var image = await _imageService.GetAsync(id).ConfigureAwait(false);
			return image.ToResource();
		}
	}
}
