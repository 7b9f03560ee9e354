/*
 * Seeds a starting configuration when the API starts on an empty install. If there are no cameras
 * and no zones but at least one plate reader, it creates one root zone and attaches cameras for
 * every reader to it. An existing camera or zone, or having no readers at all, leaves everything
 * untouched, so restarts do not add duplicates.
 */
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Zones;
using Pelrarix.Core.PlateReaders;
using NLog;

namespace Pelrarix.plugin.HelixServer.Managers
{
    public class DefaultConfigurationManager : IHandleAsync<APIStartedEvent>
    {
        private readonly ICameraService _cameraService;
        private readonly Logger _logger;
        private readonly IPlateReaderService _plateReaderService;
        private readonly IZoneService _zoneService;

        public DefaultConfigurationManager(IZoneService zoneService, ICameraService cameraService,
            IPlateReaderService plateReaderService, Logger logger)
        {
            _zoneService = zoneService;
            _cameraService = cameraService;
            _plateReaderService = plateReaderService;
            _logger = logger;
        }

        public async Task HandleAsync(APIStartedEvent message)
        {
            if (_cameraService.All().Any())
                return;

            if (_zoneService.All().Any())
                return;

            // Without readers there is nothing to create cameras for, so even the zone is skipped.
            if (!_plateReaderService.All().Any())
                return;

            _logger.Info("Creating default zone.");
            // ParentZoneId 0 makes this a root zone. The Id of the returned zone is used for every
            // camera below.
            var zone = await _zoneService.AddAsync(new Zone
            {
                Active = true,
                InheritSchedules = false,
                ParentZoneId = 0,
                Name = "Default zone",
                ScheduleIds = new System.Collections.Generic.List<int>(),
                UserIds = new System.Collections.Generic.List<int> {1}
            }).ConfigureAwait(false);

            // Each reader gets a Reader camera named after its id. For example, reader 3 yields
            // "Reader 3", plus "Environment 3" when its EnvironmentImagesNumber is above 0.
            foreach (var plateReader in _plateReaderService.All())
            {
                var readerCamera = await _cameraService.AddAsync(new Camera
                {
                    Active = true,
                    Name = "Reader " + plateReader.Id,
                    Type = CameraType.Reader,
                    PlateReaderId = plateReader.Id,
                    ZoneId = zone.Id
                }).ConfigureAwait(false);
                _logger.Info("Created reader camera: {0}", readerCamera.Name);
                // Readers that produce no environment images get no Environment camera.
                if (plateReader.EnvironmentImagesNumber > 0)
                {
                    var environmentCamera = await _cameraService.AddAsync(new Camera
                    {
                        Active = true,
                        Name = "Environment " + plateReader.Id,
                        Type = CameraType.Environment,
                        PlateReaderId = plateReader.Id,
                        ZoneId = zone.Id
                    }).ConfigureAwait(false);
                    _logger.Info("Created environment camera: {0}", environmentCamera.Name);
                }
            }
        }
    }
}
