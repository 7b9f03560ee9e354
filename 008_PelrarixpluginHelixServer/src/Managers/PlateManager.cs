/*
 * Turns plate reads into stored plate records with their images written to disk, and runs the
 * retention jobs that delete old images and trim plates. A read arrives either as a local plate
 * reader event or as an API plate resource, and both paths go through the private StorePlate.
 * StorePlate picks the reader camera and, when the camera's report type accepts the read, saves
 * the OCR and environment images. Each image record is inserted first and then its JPEG and
 * cropped plate region are written, after which the plate is inserted and each image is
 * back-linked to its Id. The save-images flag, image root and local-read flag are cached in fields
 * and refreshed when the configuration is saved, while the cleanup commands read their limits from
 * the config service on every run.
 */
using NLog;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using SyriRen;
using BeldeNix;
using Pelrarix.Common;
using Pelrarix.Common.Disk;
using Pelrarix.Common.EnsureThat;
using Pelrarix.Common.Extensions;
using Pelrarix.Common.Licensing;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.Core.PlateReaders.Events;
using Pelrarix.plugin.HelixServer.API.Plates;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Exceptions;
using Pelrarix.plugin.HelixServer.Jobs.Commands;
using Pelrarix.plugin.HelixServer.Licensing;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.HelixConfiguration;
using Pelrarix.plugin.HelixServer.Services.Images;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Image = Pelrarix.plugin.HelixServer.Services.Images.Image;
using Logger = NLog.Logger;
using Pelrarix.plugin.HelixServer.Services.Schedules;
using Pelrarix.plugin.HelixServer.Services.Zones;

namespace Pelrarix.plugin.HelixServer.Managers
{
    /// <summary>
    /// Handles plate reader and configuration events and executes the two cleanup commands, all
    /// through the shared services injected below.
    /// </summary>
    public class PlateManager : IPlateManager, IHandle<HelixConfigSavedEvent>, IHandle<PlateReadedEvent>, IExecute<DeleteOldImagesCommand>, IExecute<DeleteOldPlatesCommand>
    {
        #region readonly properties

        private readonly Logger _logger;
        private readonly IPlateService _plateService;
        private readonly IImageService _imageService;
        private readonly ICameraService _cameraService;
        private readonly IHelixConfigService _helixConfigService;
        private readonly IZoneService _zoneService;
        private readonly IScheduleService _scheduleService;
        private readonly IDiskProvider _diskProvider;
        private readonly ILicenseChecker _licenseChecker;
        private readonly IEventAggregator _eventAggregator;

        #endregion readonly properties

        #region normal properties

        /// <summary>
        /// Cached copies of configuration values, taken in the constructor and replaced together on
        /// HelixConfigSavedEvent; image saving and local-read handling use these copies, not the
        /// service.
        /// </summary>
        private bool _SavePlateImages;
        private string _imagePath;
        private bool _processLocalPlateRead;
        /// <summary>
        /// Lock object taken while the three cached settings are replaced as a group.
        /// </summary>
        private readonly object myLock = new object();

        #endregion normal properties

        #region constructors

        public PlateManager(IPlateService plateService, IImageService imageService, ICameraService cameraService, IHelixConfigService helixConfigService, IZoneService zoneService,
            IScheduleService scheduleService, IDiskProvider diskProvider, ILicenseChecker licenseChecker, IEventAggregator eventAggregator, Logger logger)
        {
            _plateService = plateService;
            _imageService = imageService;
            _cameraService = cameraService;
            _helixConfigService = helixConfigService;
            _zoneService = zoneService;
            _scheduleService = scheduleService;
            _diskProvider = diskProvider;
            _licenseChecker = licenseChecker;
            _eventAggregator = eventAggregator;
            _logger = logger;

            // Initial settings come from the config service at construction; later changes arrive
            // only through Handle(HelixConfigSavedEvent).
            _SavePlateImages = _helixConfigService.SavePlateImages;
            _imagePath = _helixConfigService.ImagePath;
            _processLocalPlateRead = _helixConfigService.ProcessLocalPlateRead;
        }

        #endregion constructors

        #region private methods

        /// <summary>
        /// Builds the folder as image root / UTC day (yyyy-MM-dd) / camera id, so a local timestamp
        /// shortly after midnight can land in the previous UTC day's folder.
        /// </summary>
        private string ImagePath(Image image)
        {
            string dayPath = image.Timestamp.ToUniversalTime().ToString("yyyy-MM-dd");

            return Path.Combine(_imagePath, dayPath, image.CameraId.ToString());
        }

        /// <summary>
        /// Writes the bytes to a new file and returns true only when the whole array was written;
        /// an existing file is left untouched and gives false, and any write exception is logged
        /// and gives false.
        /// </summary>
        private async Task<bool> SaveFile(string file, byte[] data)
        {
            if (_diskProvider.FileExists(file))
            {
                _logger.Error("File {0} already exists, not overwriting.", file);
                return false;
            }

            try
            {
                // The using block disposes the stream before true is returned, so the data is
                // flushed when the caller sees success.
                using (var stream = _diskProvider.OpenWriteStream(file))
                {
                    await stream.WriteAsync(data, 0, data.Length).ConfigureAwait(false);
                }

                return true;
            }
            catch (Exception e)
            {
                _logger.Error(e, "Error writing file: " + file);
            }
            return false;
        }

        /// <summary>
        /// Returns the same image when the camera has no overlay text; otherwise returns a new
        /// image with the text as one line at point (0, 10) in 16-point Arial, white on black.
        /// </summary>
        public VxImage DrawOverlay(VxImage image, Camera camera)
        {
            string overlayMessage = PrepareOverlayMessage(image, camera);

            VxImage newimage = image;

            if (overlayMessage.IsNotNullOrWhiteSpace())
            {
                newimage = image.AddOverlay(1, new string[] { overlayMessage }, new Point[1] { new Point(0, 10) }, new Font("Arial", 16), Color.White, Color.Black, 90, VxImage.ImageType.VX_JPEG, null, Color.Empty, 0);
            }
            return newimage;
        }

        /// <summary>
        /// Saves one of the plate's two images and returns its record, or null when the chosen
        /// image is missing, no file path was set, or anything throws.
        /// </summary>
        private async Task<Image> SaveImage(AlprPlate plate, Camera Camera, int[] position, bool IsEnvironment)
        {
            try
            {
                // IsEnvironment selects which of the plate's images is saved; a null plate or null
                // image skips straight to the null result.
                var vxImage = IsEnvironment ? plate?.ImageEnvironment : plate?.ImageOcr;
                if (vxImage != null)
                {
                    // The image timestamp is milliseconds multiplied by 10,000 because a DateTime
                    // tick is 100 ns; for example 1,500 ms becomes 15,000,000 ticks. Environment
                    // images carry no plate position.
                    var image = new Image()
                    {
                        CameraId = Camera.Id,
                        Id = 0,
                        Protected = false,
                        Timestamp = new DateTime(vxImage.GetTimeStamp * 10000, DateTimeKind.Local), // Tick convertsion
                        IsEnvironment = IsEnvironment,
                        Path = null,
                        SmallPlatePath = null,
                        PlatePosition = IsEnvironment ? null : position.ToList()
                    };

                    // The overlay is drawn before the bytes are taken, so both the stored JPEG and
                    // the plate crop cut from it contain the overlay text.
                    vxImage = DrawOverlay(vxImage, Camera);

                    var imageBytes = vxImage.GetImageBytesAs(VxImage.ImageType.VX_JPEG);
                    // The record is inserted before any file is written to obtain its Id; the
                    // public SaveImage then requires Path and SmallPlatePath to still be empty.
                    image = await _imageService.AddAsync(image).ConfigureAwait(false);

                    image = await SaveImage(imageBytes, image).ConfigureAwait(false);

                    if (image.Path.IsNotNullOrWhiteSpace() || image.SmallPlatePath.IsNotNullOrWhiteSpace())
                    {
                        return image;
                    }

                    // When neither file was written, the inserted record is removed again so no
                    // image row is left without a file.
                    await _imageService.DeleteAsync(image.Id).ConfigureAwait(false);
                }
            }
            catch (Exception e)
            {
                _logger.Warn(e, "Error saving image.");
            }

            return null;
        }

        /// <summary>
        /// Returns an empty string when the camera has no overlay text; otherwise replaces every
        /// "$timestamp$" token with the image time as date, "T", time and UTC offset (format
        /// yyyy-MM-ddTHH:mm:sszzz), using the same millisecond-to-tick conversion.
        /// </summary>
        private string PrepareOverlayMessage(VxImage image, Camera camera)
        {
            if (camera.OverlayInfo.IsNullOrWhiteSpace()) return "";
            String message = camera.OverlayInfo;

            DateTime timestamp = new DateTime(image.GetTimeStamp * 10000, DateTimeKind.Local);
            return message.Replace("$timestamp$", timestamp.ToString("yyyy-MM-ddTHH:mm:sszzz"));
        }

        /// <summary>
        /// Returns the saved images for a read, with at most one OCR image and one environment
        /// image; the list is empty when image saving is turned off or the plate is null.
        /// </summary>
        private async Task<List<Image>> SavePlateImages(AlprPlate plate, List<Camera> cameras)
        {
            var imageList = new List<Image>();
            if (!_SavePlateImages) return imageList;

            if (plate != null)
            {
                if (plate.ImageOcr != null)
                {
                    // The OCR camera is the reader whose RoiId equals the plate's or is 0 (any
                    // region); SingleOrDefault throws when more than one matches, and that
                    // exception ends in StorePlate's catch.
                    var cameraOCR = cameras.Where(c => c.Type == CameraType.Reader && (c.RoiId == plate.RoiId || c.RoiId == 0)).SingleOrDefault();

                    if (cameraOCR != null)
                    {
                        var image = await SaveImage(plate, cameraOCR, plate.PlatePosition, false).ConfigureAwait(false);
                        if (image != null)
                        {
                            imageList.Add(image);
                        }
                    }
                    else
                    {
                        _logger.Error("No ALPR camera linked to AlprId {0}", plate.AlprId);
                    }
                }
                if (plate.ImageEnvironment != null)
                {
                    // Any single environment camera in the list is used, regardless of region;
                    // more than one also throws from SingleOrDefault.
                    var cameraEnv = cameras.Where(c => c.Type == CameraType.Environment).SingleOrDefault();

                    if (cameraEnv != null)
                    {
                        var image = await SaveImage(plate, cameraEnv, null, true).ConfigureAwait(false);
                        if (image != null)
                        {
                            imageList.Add(image);
                        }
                    }
                    else
                    {
                        _logger.Error("No Environment camera linked to AlprId {0}", plate.AlprId);
                    }
                }
            }
            return imageList;
        }

        /// <summary>
        /// Stores a plate read and returns the saved record, or null when no camera is found, the
        /// report type rejects the read, or an exception occurs. A nonzero cameraId restricts the
        /// search to that one camera; otherwise every camera linked to the plate reader is used.
        /// </summary>
        private async Task<Plate> StorePlate(AlprPlate Plate, int PlateReaderId, double? latitude, double? longitude, int cameraId = 0)
        {
            try
            {
                List<Camera> cameras = new List<Camera>();

                // Get cameras ids that are associated with this lpr
                if (cameraId != 0)
                {
                    cameras.Add(_cameraService.Get(cameraId));
                }
                else
                {
                    cameras = _cameraService.FindByAlprId(PlateReaderId);
                }
                // Some of the plate reader data cames with no camara association
                if (cameras.Count == 0)
                {
                    _logger.Error("No cameras available for Id: {0}", PlateReaderId);
                    return null;
                }

                // Only process the ANPR type of camara
                var camera = cameras.Where(c => c.Type == CameraType.Reader && (c.RoiId == Plate.RoiId || c.RoiId == 0)).SingleOrDefault();
                // Without exactly one matching reader camera the read is dropped and logged; the
                // environment camera alone is not enough.
                if (camera == null)
                {
                    _logger.Error("No Reader camara defined for Id: {0}, RoiId: {1}", PlateReaderId, Plate.RoiId);
                    return null;
                }

                // Ignore the image
                if (camera.ReportType == ReportType.Freeflow && !Plate.Signaled ||
                    camera.ReportType == ReportType.Signaled && Plate.Signaled ||
                    camera.ReportType == ReportType.Both)
                {
                    // Images and the plate are saved only when the report type accepts the read:
                    // Freeflow keeps unsignaled reads, Signaled keeps signaled ones, Both keeps
                    // all. Any other combination falls through to return null without a log entry.
                    var images = await SavePlateImages(Plate, cameras).ConfigureAwait(false);

                    // 0 stands for "no OCR image" when image saving is off or the OCR save failed.
                    int ocrImageId = 0;

                    var ocrImage = images.Where(s => !s.IsEnvironment).SingleOrDefault();
                    if (ocrImage != null)
                    {
                        ocrImageId = ocrImage.Id;
                    }

                    // Environment image ids are gathered as a list even though SavePlateImages
                    // adds at most one.
                    var envImages = images.Where(s => s.IsEnvironment).Select(i => i.Id).ToList();

                    // The new record starts Pending, with the original plate number and country
                    // copied so later edits keep the reader's values. Coordinates from the caller
                    // override the camera's, and vehicle strings are upper-cased; a null make,
                    // color or model throws here and the read ends as null.
                    var plate = new Plate
                    {
                        Id = 0,
                        CameraId = camera.Id,
                        ZoneId = camera.ZoneId,
                        Confidence = (int)Plate.GlobalConfidence,
                        Country = Plate.PlateCountry,
                        OriginalCountry = Plate.PlateCountry,
                        Direction = (VehicleDirection)Plate.VehicleDirection,
                        PlateNumber = Plate.PlateNumber,
                        OriginalPlateNumber = Plate.PlateNumber,
                        Speed = (int)Plate.VehicleSpeed,
                        Status = VehicleStatus.Pending,
                        TakenOn = new DateTime(Plate.TimeStamp * 10000, DateTimeKind.Local), // Tick converstion
                        OcrImageId = ocrImageId,
                        EnvImageIds = envImages,
                        Latitude = latitude ?? camera.Latitude,
                        Longitude = longitude ?? camera.Longitude,
                        AvgDigitsHeight = Plate.AvgDigitsHeight,
                        MultiplateRate = Plate.MultiplateRate,
                        ProcessingTimeOCR = Plate.ProcessingTimeOCR,
                        Signaled = Plate.Signaled,
                        VehicleMaker = Plate.VehicleMake.ToUpperInvariant(),
                        VehicleColor = Plate.VehicleColor.ToUpperInvariant(),
                        VehicleModel = Plate.VehicleModel.ToUpperInvariant()
                    };

                    // The plate is inserted after its images because the images were saved first;
                    // each image's PlateId is then filled in from the new plate Id and persisted
                    // one by one.
                    plate = await _plateService.AddAsync(plate).ConfigureAwait(false);

                    foreach (var image in images)
                    {
                        image.PlateId = plate.Id;
                        await _imageService.UpdatePlateIdAsync(image).ConfigureAwait(false);
                    }

                    return plate;
                }
            }
            catch (Exception e)
            {
                _logger.Error(e, "Error saving plate.");
            }
            return null;
        }

        #endregion private methods

        #region public methods

        /// <summary>
        /// Handles reads only when local processing is enabled, blocking on the async store;
        /// PlateAddedEvent is published only when a record was actually created.
        /// </summary>
        public void Handle(PlateReadedEvent message)
        {
            if (_processLocalPlateRead)
            {
                var plate = StorePlate(message.Plate, message.PlateReaderId, message.Latitude, message.Longitude).GetAwaiter().GetResult();
                if (plate != null)
                {
                    _eventAggregator.PublishEvent(new PlateAddedEvent(plate));
                }
            }
        }

        /// <summary>
        /// Re-reads the three cached settings so the following saves use the new image root and
        /// flags.
        /// </summary>
        public void Handle(HelixConfigSavedEvent message)
        {
            lock (myLock)
            {
                _SavePlateImages = _helixConfigService.SavePlateImages;
                _imagePath = _helixConfigService.ImagePath;
                _processLocalPlateRead = _helixConfigService.ProcessLocalPlateRead;
            }
        }

        /// <summary>
        /// Loads the image record by id and passes it to the record overload; a lookup failure is
        /// logged and not rethrown.
        /// </summary>
        private async Task DeleteImageAsync(int imageId)
        {
            try
            {
                var image = await _imageService.GetAsync(imageId).ConfigureAwait(false);
                await DeleteImageAsync(image).ConfigureAwait(false);
            }
            catch (Exception e)
            {
                _logger.Error(e, "Error deleting image: " + imageId);
            }
        }

        /// <summary>
        /// Deletes the full image file and the plate crop when they exist, then the record. An
        /// IOException on either file is logged and does not stop the record deletion, and any
        /// other failure is logged and swallowed.
        /// </summary>
        private async Task DeleteImageAsync(Image image)
        {
            try
            {
                if (image.Path != null && _diskProvider.FileExists(image.Path))
                {
                    _logger.Trace("Deleting file: " + image.Path);
                    try
                    {
                        _diskProvider.DeleteFile(image.Path);
                    }
                    catch (IOException ex)
                    {
                        _logger.Error("Error deleting file " + image.Path, ex);
                    }
                }
                if (image.SmallPlatePath != null && _diskProvider.FileExists(image.SmallPlatePath))
                {
                    _logger.Trace("Deleting file: " + image.SmallPlatePath);
                    try
                    {
                        _diskProvider.DeleteFile(image.SmallPlatePath);
                    }
                    catch (IOException ex)
                    {
                        _logger.Error("Error deleting file " + image.SmallPlatePath, ex);
                    }
                }

                await _imageService.DeleteAsync(image.Id).ConfigureAwait(false);
            }
            catch (Exception el)
            {
                _logger.Error(el, "Error deleting image: " + image.Id);
            }
        }

        /// <summary>
        /// Deletes images older than ImageDaysLimit days, measured from local time now; a limit of
        /// 0 turns this off. Images are handled in passes: after each pass the query runs again,
        /// and another pass starts only while the query returns more than 20,000 images. For
        /// example, a re-query of 25,000 starts another pass, while 15,000 ends the run and leaves
        /// them for the next run.
        /// </summary>
        public void Execute(DeleteOldImagesCommand message, CancellationToken cancellationToken)
        {
            // Only delete the images is they are older than X days
            int ImageDaysLimit = _helixConfigService.ImageDaysLimit;
            // We skip old images delete
            if (ImageDaysLimit == 0)
            {
                return;
            }

            var date = DateTime.Now.AddDays(-ImageDaysLimit);
            // Cancellation is checked after the first query, per image, and in the loop condition,
            // so a cancelled run can stop part way through a pass.
            var files = _imageService.FindImagesBeforeAsync(date).GetAwaiter().GetResult();

            if (cancellationToken.IsCancellationRequested)
            {
                return;
            }

            do
            {
                _logger.Info("Deleting {0} images", files.Count());

                int imagesDeleted = 0;

                foreach (Image image in files)
                {
                    // Progress is logged before each image at counts 0, 100, 200 and so on.
                    if (imagesDeleted % 100 == 0)
                    {
                        _logger.Trace("Delete progress {0}/{1}", imagesDeleted, files.Count());
                    }
                    imagesDeleted++;

                    try
                    {
                        if (cancellationToken.IsCancellationRequested)
                        {
                            return;
                        }

                        // Before the image is deleted, its plate reference is detached: a matching
                        // OcrImageId is reset to 0 and a matching environment id is removed, with
                        // each change saved separately. When the plate no longer exists, a warning
                        // is logged and the image is still deleted.
                        if (image.PlateId > 0)
                        {
                            try
                            {
                                var plate = _plateService.GetAsync(image.PlateId).GetAwaiter().GetResult();

                                if (plate.OcrImageId == image.Id)
                                {
                                    plate.OcrImageId = 0;
                                    _plateService.UpdateImagesAsync(plate).GetAwaiter().GetResult();
                                }

                                if (plate.EnvImageIds.Contains(image.Id))
                                {
                                    plate.EnvImageIds.Remove(image.Id);
                                    _plateService.UpdateImagesAsync(plate).GetAwaiter().GetResult();
                                }
                            }
                            catch (ModelNotFoundException)
                            {
                                _logger.Warn("The plate {0} was not found while deleting the associated image {1}", image.PlateId, image.Id);
                            }
                        }

                        // A failure for one image is logged and the loop moves on to the next.
                        DeleteImageAsync(image).GetAwaiter().GetResult();
                    }
                    catch (Exception e)
                    {
                        _logger.Error(e, "Error deleting image: " + image.Id);
                    }
                }

                _logger.Info("Deleted {0} images", files.Count());
                // The same cutoff date is reused, so only images that are still older than the
                // first computed date are found again.
                files = _imageService.FindImagesBeforeAsync(date).GetAwaiter().GetResult();
            }
            while (files.Count() > 20000 && !cancellationToken.IsCancellationRequested);
        }

        /// <summary>
        /// Returns maximum plates registered
        /// </summary>
        /// <returns></returns>
        private int GetMaximum()
        {
            // Basic (default)
            int maxPlates = 100000;

            // Standard
            if (_licenseChecker.CheckFeature((int)HelixFeatures.Standard))
            {
                // Tiers are checked from lowest to highest, and each later match overwrites the
                // earlier one, so the highest licensed tier wins. With Standard and Pro both
                // licensed the result is 10,000,000; with none it is 100,000.
                maxPlates = 1000000;
            }

            // Pro
            if (_licenseChecker.CheckFeature((int)HelixFeatures.Pro))
            {
                maxPlates = 10000000;
            }

            // Enterprise
            if (_licenseChecker.CheckFeature((int)HelixFeatures.Enterprise))
            {
                maxPlates = 50000000;
            }

            return maxPlates;
        }

        /// <summary>
        /// Trims plates in two stages: first by age, using a UTC cutoff, unlike the local-time
        /// image cleanup; then, without an Ultimate license, down to the license cap. Cancellation
        /// is checked between the stages and before the date lookup.
        /// </summary>
        public void Execute(DeleteOldPlatesCommand message, CancellationToken cancellationToken)
        {
            // Only delete the registries is they are older than X days
            int PlateDaysLimit = _helixConfigService.PlateDaysLimit;

            // A zero or negative PlateDaysLimit skips the age stage entirely.
            if (PlateDaysLimit > 0)
            {
                // Here we set the cut off point
                var dateCutOff = DateTime.UtcNow.AddDays(-PlateDaysLimit);
                // All plates before this date are deleted
                int totalDeleted = _plateService.DeletePlatesBeforeAsync(dateCutOff).GetAwaiter().GetResult();
                _logger.Info(String.Format("Deleted {0} plates", totalDeleted));
            }

            if (cancellationToken.IsCancellationRequested) { return; }

            // If ultimate skip plates deleting
            if (!_licenseChecker.CheckFeature((int)HelixFeatures.Ultimate))
            {
                // Get maximum plates for license
                int maximumPlates = GetMaximum();
                // Get current total plates
                int remainingPlates = _plateService.GetTotalPlates().GetAwaiter().GetResult() - maximumPlates;
                // If license more plate storted than allowed
                if (remainingPlates > 0)
                {
                    // If cancellation not requested
                    if (!cancellationToken.IsCancellationRequested)
                    {
                        // Get date for remainingPlates
                        var date = _plateService.FindPlateAtOrderByDate(remainingPlates).GetAwaiter().GetResult();
                        // remainingPlates is the excess over the cap; for example 120,000 plates
                        // under Basic's 100,000 gives 20,000. That count is passed to the date
                        // lookup, and plates taken before the returned plate's TakenOn minus 1 ms
                        // are deleted, so the plate at that time is kept. A null result deletes
                        // nothing.
                        if (date != null)
                        {
                            // Delete all the plates before date
                            // Delete everything before the date minus 1ms
                            int totalDeleted = _plateService.DeletePlatesBeforeAsync(date.TakenOn.AddMilliseconds(-1)).GetAwaiter().GetResult();
                            _logger.Debug(String.Format("Deleted {0} plates", totalDeleted));
                        }
                    }
                }
            }
        }

        #endregion public methods

        #region public external depend methods

        /// <summary>
        /// Writes the image bytes for an already inserted record and returns it. The record must be
        /// non-null and have neither path set, or BadImageUploadException is thrown. When the main
        /// write fails, the record comes back unchanged with empty paths and is not updated in the
        /// service, which lets the caller treat it as unsaved.
        /// </summary>
        public async Task<Image> SaveImage(byte[] imageBytes, Image image)
        {
            Ensure.That(image, () => image).IsNotNull();

            if (image.Path.IsNotNullOrWhiteSpace() || image.SmallPlatePath.IsNotNullOrWhiteSpace())
            {
                throw new BadImageUploadException("Path or SmallPlatePath should not be set when calling this method.");
            }

            var path = ImagePath(image);

            // The day/camera folder must exist before the write because SaveFile only opens a file
            // stream.
            _diskProvider.EnsureFolder(path);

            // A new GUID name per file keeps images in the same folder apart; SaveFile would
            // refuse an existing name anyway.
            var file = Path.Combine(path, Guid.NewGuid() + ".jpg");
            var ok = await SaveFile(file, imageBytes).ConfigureAwait(false);

            if (ok)
            {
                image.Path = file;

                // Save plate region
                if (image.PlatePosition != null && image.PlatePosition.Any(s => s != 0) && !image.IsEnvironment)
                {
                    // The plate crop is made only for OCR images whose position is present and not
                    // all zeros. The position is read as [left, top, right, bottom].
                    try
                    {
                        // For example, [100, 200, 300, 260] gives x 100, y 200, width 200 and
                        // height 60; Inflate(8, 8) widens this to x 92, y 192, width 216 and
                        // height 76, and the intersection then clips it to the image bounds.
                        var plateRect = new Rectangle(
                            image.PlatePosition[0],
                            image.PlatePosition[1],
                            image.PlatePosition[2] - image.PlatePosition[0],
                            image.PlatePosition[3] - image.PlatePosition[1]);

                        // Expand plate region, increase border
                        plateRect.Inflate(8, 8);

                        // Load source image
                        var tempImageOCR = VxImage.vxCreateFromImage(imageBytes, 0L, 90, VxImage.ImageType.VX_JPEG);

                        // Contract rectangle not to get out of image
                        plateRect.Intersect(new Rectangle(0, 0, tempImageOCR.Width, tempImageOCR.Height));

                        // An empty rectangle means the box lies entirely outside the image; the
                        // thrown exception is caught below, so only SmallPlatePath stays unset and
                        // the full image is still kept.
                        if (plateRect.IsEmpty)
                        {
                            throw new Exception("Empty rectangle");
                        }

                        var plateImage = tempImageOCR.CreateImageRegion(plateRect, tempImageOCR.GetImageType);

                        if (plateImage == null)
                        {
                            throw new Exception("Error creating image region:" + plateRect);
                        }

                        // Get the bytes of the region
                        imageBytes = plateImage.GetImageBytesAs(VxImage.ImageType.VX_JPEG);

                        // A null at either conversion step also aborts only the crop, through the
                        // same catch.
                        if (imageBytes == null)
                        {
                            throw new Exception("Error getting image bytes");
                        }

                        // The crop gets its own GUID name in the same folder, and SmallPlatePath
                        // is set only when that write succeeds.
                        var filePlate = Path.Combine(path, Guid.NewGuid() + ".jpg");
                        var okPlate = await SaveFile(filePlate, imageBytes).ConfigureAwait(false);
                        if (okPlate)
                        {
                            image.SmallPlatePath = filePlate;
                        }
                    }
                    catch (Exception el)
                    {
                        // Crop errors are logged only, and the update below still saves the full
                        // image Path.
                        _logger.Error(el, "Error saving plate region");
                    }
                }

                // Update image
                image = await _imageService.UpdateAsync(image).ConfigureAwait(false);
            }

            return image;
        }

        /// <summary>
        /// Stores a plate submitted as a resource: it is mapped to a model, converted to a reader
        /// plate using the camera's PlateReaderId, and stored against that camera only. Capturer
        /// fields are then saved, image ids already uploaded are linked both ways, and
        /// PlateAddedEvent is published. Any exception is logged and gives null, even if the plate
        /// record was already inserted.
        /// </summary>
        public async Task<Plate> StorePlate(PlateResource plateResource)
        {
            try
            {
                var plate = PlateResourceMapper.ToModel(plateResource);
                var camera = _cameraService.Get(plate.CameraId);

                var alprPlate = plate.ToAlprPlate(camera.PlateReaderId);

                plate = await StorePlate(alprPlate, alprPlate.AlprId, plate.Latitude, plate.Longitude, plate.CameraId).ConfigureAwait(false);

                if (plate != null)
                {
                    plate.CapturerId = plateResource.CapturerId;
                    plate.CapturerType = plateResource.CapturerType;
                    await _plateService.UpdateCapturerAsync(plate).ConfigureAwait(false);

                    // Image linking and the single UpdateImagesAsync call run only when the
                    // resource names an OCR image or at least one environment image.
                    if ((plateResource.OcrImageId > 0) || (plateResource.EnvImageIds.Count > 0))
                    {
                        if (plateResource.OcrImageId > 0)
                        {
                            // The resource's OCR image id replaces whatever OCR id the store step
                            // set, and that image's record is pointed at the new plate.
                            plate.OcrImageId = plateResource.OcrImageId;

                            var imageOCR = await _imageService.GetAsync(plate.OcrImageId).ConfigureAwait(false);
                            imageOCR.PlateId = plate.Id;
                            await _imageService.UpdateAsync(imageOCR).ConfigureAwait(false);
                        }

                        foreach (var ImageId in plateResource.EnvImageIds)
                        {
                            // Resource environment ids are appended to any ids set during storing,
                            // and each image record gets the plate Id.
                            plate.EnvImageIds.Add(ImageId);

                            var imageENV = await _imageService.GetAsync(ImageId).ConfigureAwait(false);
                            imageENV.PlateId = plate.Id;
                            await _imageService.UpdateAsync(imageENV).ConfigureAwait(false);
                        }

                        await _plateService.UpdateImagesAsync(plate).ConfigureAwait(false);
                    }

                    _eventAggregator.PublishEvent(new PlateAddedEvent(plate));
                }
                return plate;
            }
            catch (Exception e)
            {
                _logger.Error(e, "Error creating new plate");
            }
            return null;
        }

        #endregion public external depend methods

        /// <summary>
        /// Maps a license tier to a plate cap, where -1 means no limit for Ultimate. Standard has
        /// no case here and falls to the 100,000 default, as does any other value.
        /// </summary>
        private int GetMaximumPlates(HelixFeatures feature)
        {
            switch (feature)
            {
                case HelixFeatures.Basic:
                    return 100 * 1000;

                case HelixFeatures.Pro:
                    return 10 * 1000 * 1000;

                case HelixFeatures.Enterprise:
                    return 50 * 1000 * 1000;

                case HelixFeatures.Ultimate:
                    // No limits
                    return -1;

                default:
                    return 100 * 1000;
            }
        }
    }
}
