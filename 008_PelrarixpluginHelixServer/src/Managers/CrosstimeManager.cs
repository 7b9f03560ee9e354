/*
 * Measures how long a vehicle took from an entrance camera to an exit camera of an aforo that has
 * Crosstime set. When a plate is read at an exit, the newest stored read of the same plate number
 * at any of that aforo's entrance cameras, within aforo.MaxSearchTime, supplies the start time.
 * The elapsed seconds go on the exit plate, HasExit is set on the entrance plate, both are saved,
 * and a change event is published for each. Whether the handler acts at all is fixed once, at
 * construction, by the license check.
 */
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using NLog;
using Pelrarix.Common.Licensing;
using Pelrarix.Core.Messaging.Events;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Services.Aforos;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Plates;

namespace Pelrarix.plugin.HelixServer.Managers
{
  public class CrosstimeManager : IHandleAsync<PlateAddedEvent>
  {
    private readonly IPlateService _plateService;
    private readonly ICameraService _cameraService;
    private readonly IAforoService _aforoService;
    private readonly Logger _logger;
    private readonly ILicenseChecker _licenseChecker;
    private readonly bool _active;
    private readonly IEventAggregator _eventAggregator;

    public CrosstimeManager(IEventAggregator eventAggregator, ICameraService cameraService, IAforoService aforoService, IPlateService plateService, ILicenseChecker licenseChecker, Logger logger)
    {
      _logger = logger;
      _plateService = plateService;
      _cameraService = cameraService;
      _aforoService = aforoService;
      _licenseChecker = licenseChecker;
      _eventAggregator = eventAggregator;
      _active = _licenseChecker.CheckFeature(13);
    }

    public async Task HandleAsync(PlateAddedEvent message)
    {

      if (!_active)
      {
        return;
      }

      var aforos = _aforoService.All().Where(s => s.Crosstime);

      if (aforos.Count() == 0)
      {
        return;
      }

      var plate = message?.Plate;

      if (plate == null)
      {
        return;
      }

      var camera = _cameraService.Get(plate.CameraId);

      if (camera == null)
      {
        return;
      }

      foreach (var aforo in aforos)
      {

        if (!aforo.ExitCameraIds.Contains(camera.Id))
        {
          continue;
        }

        // Only exit reads with an accepted direction are timed, by the same rule AforoManager uses
        // for counting.
        if (!(aforo.IgnoreCarDirection || camera.ExpectedDirection == VehicleDirection.Unknown ||
              plate.Direction == VehicleDirection.Unknown || plate.Direction == VehicleDirection.Stopped ||
              plate.Direction == camera.ExpectedDirection))
        {
          continue;
        }


        var plates = new List<Plate>();

        foreach (var entranceId in aforo.EntranceCameraIds)
        {

          var foundPlates =
            await
              _plateService.FindByPlateAndCameraIdAndNotExitInGivenTimeAsync(plate.PlateNumber, entranceId,
                aforo.MaxSearchTime).ConfigureAwait(false);

          plates.AddRange(foundPlates);
        }


        // Takes the newest entrance read across all entrance cameras of this aforo.
        var plateEntrance = plates.OrderByDescending(c => c.TakenOn).FirstOrDefault();

        if (plateEntrance == null)
        {
          continue;
        }

        // Both times are converted to UTC first; an entrance at 10:00:00 and an exit at 10:12:30
        // give 750 seconds.
        plate.CrossTime = (plate.TakenOn.ToUniversalTime() - plateEntrance.TakenOn.ToUniversalTime()).TotalSeconds;

        _logger.Trace("Plate {0} - {1} seconds", plate.PlateNumber, plate.CrossTime);

        plateEntrance.HasExit = true;

        await _plateService.UpdateCrossTimeAsync(plate).ConfigureAwait(false);
        await _plateService.UpdateHasExitAsync(plateEntrance).ConfigureAwait(false);

        _eventAggregator.PublishEvent(new PublishPlateChangesEvent(plate.Id, plate.ZoneId));
        _eventAggregator.PublishEvent(new PublishPlateChangesEvent(plateEntrance.Id, plateEntrance.ZoneId));
        // Only the first aforo that finds an entrance read is processed, so CrossTime is written
        // once per plate even if several aforos share the exit camera.
        break;
      }
    }
  }
}
