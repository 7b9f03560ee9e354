/*
 * Keeps a running Count on each aforo record from plate reads at the cameras listed as its
 * entrances and exits. At plugin start, Handle(PluginStartEvent) rebuilds every count from stored
 * plates since the last reset time and saves it. After that, each PlateAddedEvent adds or removes
 * one per matching aforo through the aforo service and publishes a change event.
 * CheckAforoResetCommand zeroes the counts whose reset time falls in the current minute. All three
 * paths read and write the same records held by the aforo service, so later increments build on
 * the count rebuilt at startup.
 */
using System;
using System.Linq;
using System.Threading;
using Pelrarix.Common.TPL;
using Pelrarix.Core.LifeCycle;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.plugin.HelixServer.Events;
using Pelrarix.plugin.HelixServer.Jobs.Commands;
using Pelrarix.plugin.HelixServer.Services.Aforos;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.Core.Messaging.Events;
using NLog;

namespace Pelrarix.plugin.HelixServer.Managers
{

  public class AforoManager : IExecute<CheckAforoResetCommand>, IHandle<PlateAddedEvent>, IHandle<PluginStartEvent>
  {
    private readonly IAforoService _aforoService;
    private readonly ICameraService _cameraService;
    private readonly IEventAggregator _eventAggregator;
    private readonly Logger _logger;
    private readonly IPlateService _plateService;

    public AforoManager(IEventAggregator eventAggregator, ICameraService cameraService, IAforoService aforoService, IPlateService plateService, Logger logger)
    {
      _logger = logger;
      _aforoService = aforoService;
      _plateService = plateService;
      _eventAggregator = eventAggregator;
      _cameraService = cameraService;
    }

    /// <summary>
    /// Matches on hour and minute only, comparing each ResetTime converted to local time with the
    /// local clock. The command therefore has to run at least once in every minute a reset is due,
    /// or that reset waits until the next day; two runs in the same minute zero the count twice.
    /// </summary>
    public void Execute(CheckAforoResetCommand message, CancellationToken cancellationToken)
    {
      var aforos = _aforoService.All();

      foreach (var aforo in aforos.Where(s => s.ResetTime.ToLocalTime().Hour == DateTime.Now.Hour && s.ResetTime.ToLocalTime().Minute == DateTime.Now.Minute))
      {
        aforo.Count = 0;
        // The zeroed record is written back synchronously, and no change event is published for
        // the reset.
        AsyncHelper.RunSync(() => _aforoService.UpdateAsync(aforo));
      }
    }

    public void Handle(PluginStartEvent message)
    {
      var aforos = _aforoService.All();

      foreach (var aforo in aforos)
      {
        var actualTime = DateTime.UtcNow;

        DateTime initTime = new DateTime(actualTime.Year, actualTime.Month, actualTime.Day, aforo.ResetTime.Hour, aforo.ResetTime.Minute, 0, DateTimeKind.Utc);

        // If the reset moment is still ahead, the period began yesterday: at 08:30 UTC a 22:00
        // reset gives yesterday 22:00, while a 06:00 reset keeps today 06:00.
        if (initTime > actualTime)
        {
          initTime = initTime.AddDays(-1);
        }

        _logger.Debug("Initializing aforo {0} from: {1}", aforo.Id, initTime);

        aforo.Count = 0;

        foreach (var entranceId in aforo.EntranceCameraIds)
        {
          var entranceCamera = _cameraService.Get(entranceId);
          // When direction is ignored or unknown, reads in all four directions count as arrivals.
          if (aforo.IgnoreCarDirection || entranceCamera.ExpectedDirection == VehicleDirection.Unknown)
          {
            aforo.Count += _plateService.CountPlatesSinceByCameraAsync(initTime, entranceId, VehicleDirection.Unknown, VehicleDirection.Stopped, VehicleDirection.GettingCloser, VehicleDirection.GettingFarther).GetAwaiter().GetResult();
          }
          else if (entranceCamera.ExpectedDirection == VehicleDirection.GettingCloser)
          {
            // With GettingCloser expected, Unknown, Stopped and GettingCloser reads count in and
            // GettingFarther reads count out; for example 40 in and 3 out adds 37.
            aforo.Count += _plateService.CountPlatesSinceByCameraAsync(initTime, entranceId, VehicleDirection.Unknown, VehicleDirection.Stopped, VehicleDirection.GettingCloser).GetAwaiter().GetResult();
            aforo.Count -= _plateService.CountPlatesSinceByCameraAsync(initTime, entranceId, VehicleDirection.GettingFarther).GetAwaiter().GetResult();
          }
          else if (entranceCamera.ExpectedDirection == VehicleDirection.GettingFarther)
          {
            aforo.Count += _plateService.CountPlatesSinceByCameraAsync(initTime, entranceId, VehicleDirection.Unknown, VehicleDirection.Stopped, VehicleDirection.GettingFarther).GetAwaiter().GetResult();
            aforo.Count -= _plateService.CountPlatesSinceByCameraAsync(initTime, entranceId, VehicleDirection.GettingCloser).GetAwaiter().GetResult();
          }
          _logger.Debug("aforo {0} with camera entrance {1} is {2}", aforo.Id, entranceCamera.Name, aforo.Count);
        }

        // Exit cameras mirror the entrance rules with the signs swapped.
        foreach (var exitId in aforo.ExitCameraIds)
        {
          var exitCamera = _cameraService.Get(exitId);

          if (aforo.IgnoreCarDirection || exitCamera.ExpectedDirection == VehicleDirection.Unknown)
          {
            aforo.Count -= _plateService.CountPlatesSinceByCameraAsync(initTime, exitId, VehicleDirection.Unknown, VehicleDirection.Stopped, VehicleDirection.GettingCloser, VehicleDirection.GettingFarther).GetAwaiter().GetResult();
          }
          else if (exitCamera.ExpectedDirection == VehicleDirection.GettingCloser)
          {
            aforo.Count -= _plateService.CountPlatesSinceByCameraAsync(initTime, exitId, VehicleDirection.Unknown, VehicleDirection.Stopped, VehicleDirection.GettingCloser).GetAwaiter().GetResult();
            aforo.Count += _plateService.CountPlatesSinceByCameraAsync(initTime, exitId, VehicleDirection.GettingFarther).GetAwaiter().GetResult();
          }
          else if (exitCamera.ExpectedDirection == VehicleDirection.GettingFarther)
          {
            aforo.Count -= _plateService.CountPlatesSinceByCameraAsync(initTime, exitId, VehicleDirection.Unknown, VehicleDirection.Stopped, VehicleDirection.GettingFarther).GetAwaiter().GetResult();
            aforo.Count += _plateService.CountPlatesSinceByCameraAsync(initTime, exitId, VehicleDirection.GettingCloser).GetAwaiter().GetResult();
          }
          _logger.Debug("aforo {0} with camera exit {1} is {2}", aforo.Id, exitCamera.Name, aforo.Count);
        }

        // When exits outnumber entrances since initTime the total would be negative, so it is
        // clamped to zero before saving.
        if (aforo.Count < 0)
        {
          aforo.Count = 0;
        }

        _logger.Debug("Aforo {0} start with {1}", aforo.Id, aforo.Count);

        _aforoService.UpdateAsync(aforo).GetAwaiter().GetResult();
      }
    }

    /// <summary>
    /// Applies one plate read to every aforo. An entrance camera adds one for an accepted direction
    /// and removes one for the opposite direction; exit cameras do the reverse.
    /// </summary>
    public void Handle(PlateAddedEvent message)
    {
      var plate = message.Plate;

      if (plate == null)
      {
        return;
      }

      var camera = _cameraService.Get(plate.CameraId);

      if (camera == null)
      {
        return;
      }

      var aforos = _aforoService.All();

      foreach (var aforo in aforos)
      {
        if (aforo.EntranceCameraIds.Contains(camera.Id))
        {
          // A direction is accepted if the aforo ignores direction, the camera expects none, the
          // plate is Unknown or Stopped, or it equals the expected direction; the startup rebuild
          // uses the same split.
          if (aforo.IgnoreCarDirection || camera.ExpectedDirection == VehicleDirection.Unknown ||
              plate.Direction == VehicleDirection.Unknown || plate.Direction == VehicleDirection.Stopped ||
              plate.Direction == camera.ExpectedDirection)
          {
            _logger.Trace("Processing entrance on aforo for {0}", plate.PlateNumber);
            _aforoService.AddOne(aforo.Id);
            _logger.Trace("Processed aforo for {0}", plate.PlateNumber);
          }
          else
          {
            _aforoService.RemoveOne(aforo.Id);
            _logger.Warn("Counting: {0} - Car {1} going out from an entrance {2}", aforo.Name, plate.PlateNumber,
              camera.Name);
          }
        }

        // Not an else: a camera listed as both entrance and exit applies both changes, which
        // cancel out.
        if (aforo.ExitCameraIds.Contains(camera.Id))
        {
          if (aforo.IgnoreCarDirection || camera.ExpectedDirection == VehicleDirection.Unknown ||
              plate.Direction == VehicleDirection.Unknown || plate.Direction == VehicleDirection.Stopped ||
              plate.Direction == camera.ExpectedDirection)
          {
            _logger.Trace("Processing exit on aforo for {0}", plate.PlateNumber);
            _aforoService.RemoveOne(aforo.Id);
            _logger.Trace("Processed aforo for {0}", plate.PlateNumber);
          }
          else
          {
            _aforoService.AddOne(aforo.Id);
            _logger.Warn("Counting: {0} - Car {1} going in from an exit {2}", aforo.Name, plate.PlateNumber,
              camera.Name);
          }
        }

        // Published for every aforo in the loop, including those that don't list this camera.
        _eventAggregator.PublishEvent(new PublishAforoChangesEvent(aforo.Id, plate.ZoneId));
      }
    }
  }
}
