using System.Collections.Generic;
using System.Linq;
using Pelrarix.plugin.HelixServer.Services.Aforos;

namespace Pelrarix.plugin.HelixServer.API.Aforos
{
    /// <summary>
    /// Responsible for implementing class members from AforoResource into Model Aforo class members 
    /// </summary>
    public static class AforoResourceMapper
    {
        /// <summary>
        /// Responsible for implementing the model class member values to a new AforoResource object
        /// </summary>
        /// <param name="model"></param>
        /// <returns></returns>
        public static AforoResource ToResource(this Aforo model)
        {
            return model == null
                ? null
                : new AforoResource {
                    Count = model.Count,
                    EntranceCameraIds = model.EntranceCameraIds,
                    ExitCameraIds = model.ExitCameraIds,
                    Id = model.Id,
                    Name = model.Name,
                    ResetTime = model.ResetTime,
                    MaxCount = model.MaxCount,
                    IgnoreCarDirection = model.IgnoreCarDirection,
                    TimeInZoneAlarm = model.TimeInZoneAlarm,
                    MaxMinutesInZone = model.MaxMinutesInZone,
                    Crosstime = model.Crosstime,
                    MaxSearchTime = model.MaxSearchTime
                };
        }

        /// <summary>
        /// Responsible for implementing the AforoResource class member values to a new Aforo Service model object
        /// </summary>
        /// <param name="resource"></param>
        /// <returns></returns>
        public static Aforo ToModel(this AforoResource resource)
        {
            return resource == null
                ? null
                : new Aforo {
                    Count = resource.Count,
                    EntranceCameraIds = resource.EntranceCameraIds,
                    ExitCameraIds = resource.ExitCameraIds,
                    Id = resource.Id,
                    Name = resource.Name,
                    ResetTime = resource.ResetTime,
                    MaxCount = resource.MaxCount,
                    IgnoreCarDirection = resource.IgnoreCarDirection,
                    MaxMinutesInZone = resource.MaxMinutesInZone,
                    TimeInZoneAlarm = resource.TimeInZoneAlarm,
                    Crosstime = resource.Crosstime,
                    MaxSearchTime = resource.MaxSearchTime
                };
        }

        /// <summary>
        /// Responsible for implementing a List of model members into a new AforoResource object
        /// </summary>
        /// <param name="model"></param>
        /// <returns></returns>
        public static List<AforoResource> ToResource(this IEnumerable<Aforo> model)
        {
            return model.Select(ToResource).ToList();
        }
    }
}
