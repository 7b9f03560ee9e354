/*
 * Accepts a file upload for an image record that exists but has no stored file yet. It saves the
 * bytes through the plate manager and returns the updated image as JSON. When the image's camera
 * has overlay info, the bytes are first decoded, overlaid and re-encoded. An image linked to a
 * plate also publishes a plate-change event carrying the plate and zone ids.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Nancy;
using Nancy.ModelBinding;
using Nancy.Responses;
using Nancy.Security;
using NLog;
using Pelrarix.Common.Extensions;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Managers;
using Pelrarix.plugin.HelixServer.Nancy.Extensions;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Images;
using Pelrarix.plugin.HelixServer.Services.Plates;
using BeldeNix;

namespace Pelrarix.plugin.HelixServer.API.Plates
{
	public class ImageUploadModule : NancyModule
	{
		private readonly IEventAggregator _eventAggregator;

		private readonly IImageService _imageService;

		private readonly Logger _logger;

		private readonly PlateManager _plateManager;

		private readonly IPlateService _plateService;


		public ImageUploadModule(PlateManager plateManager, IPlateService plateService, IEventAggregator eventAggregator,
			IAuditService auditService, IImageService imageService, Logger logger) : base("/api/imageupload")
		{
			_logger = logger;
			_plateManager = plateManager;
			_imageService = imageService;
			_plateService = plateService;
			_eventAggregator = eventAggregator;

			// The route takes one to ten digits as the image id, for example POST
			// /api/imageupload/42.
			Post["/(?<id>[\\d]{1,10})", true] =
				async (options, ct) =>
				{
					return await SaveFile(options.id, ct).ConfigureAwait(false);
				};
		}

		private async Task<JsonResponse<ImageResource>> SaveFile(int id, System.Threading.CancellationToken ct)
		{
			this.RequiresAnyClaim(new[] { "Admin", "Plates" });
			var image = await _imageService.GetAsync(id).ConfigureAwait(false);
			if (image != null)
			{
				// Files are written only once. An image that already has a path is never
				// overwritten; that case is logged at debug level and then ends in the not-found
				// exception below.
				if (image.Path.IsNullOrWhiteSpace())
				{
					// Only the first uploaded file is used, and any others are ignored.
					var file = Request.Files.FirstOrDefault();
					if (file != null)
					{
						using (var ms = new MemoryStream())
						{
							await file.Value.CopyToAsync(ms).ConfigureAwait(false);
							// If the request was cancelled during the copy, nothing is saved and
							// null is returned.
							if (!ct.IsCancellationRequested)
							{
								if (image.Camera.Value != null && image.Camera.Value.OverlayInfo.IsNotNullOrWhiteSpace())
								{
									var img = ms.ToArray();
									// Ticks divided by 10000 gives milliseconds, because a tick is
									// 100 ns. For example, one second is 10,000,000 ticks, which
									// becomes 1000.
									var vximage = VxImage.vxCreateFromImage(img, image.Timestamp.ToLocalTime().Ticks/10000, 90);

									vximage = _plateManager.DrawOverlay(vximage, image.Camera.Value);
									image = await _plateManager.SaveImage(vximage.GetImageBytes, image).ConfigureAwait(false);
								}
								else
								{
									image = await _plateManager.SaveImage(ms.ToArray(), image).ConfigureAwait(false);
								}

								// Only images attached to a plate publish the change event.
								if (image.PlateId > 0)
								{
									var plate = await _plateService.GetAsync(image.PlateId).ConfigureAwait(false);
									_eventAggregator.PublishEvent(new PublishPlateChangesEvent(plate.Id, plate.ZoneId));
								}

								return ImageResourceMapper.ToResource(image).AsResponse();
							}
							return null;
						}
					}
				}
				else
				{
					_logger.Debug("Trying to overwrite existing file: {0} {1}", image.Path, image.Id);
				}
			}
			// Reached when the image is missing, already has a file, or no file was sent. All
			// three cases are reported as not found.
			throw new ModelNotFoundException(typeof(ImageResource), id);
		}
	}
}
