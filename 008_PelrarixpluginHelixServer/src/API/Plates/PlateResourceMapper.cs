/*
 * Converts between the Plate service model and the PlateResource sent over REST, field by field.
 * Both single-object methods return null for null input. List-valued fields such as EnvImageIds
 * are assigned by reference, so the source and the copy share the same list.
 */
using System.Collections.Generic;
using System.Linq;
using Pelrarix.plugin.HelixServer.Services.Plates;

namespace Pelrarix.plugin.HelixServer.API.Plates
{
	/// <summary>
	/// Helper methods to connect plate services (data layer) to REST
	/// </summary>
	public static class PlateResourceMapper
	{
		/// <summary>
		/// Service object to resource
		/// </summary>
		/// <param name="model">The service object</param>
		/// <returns>A new resource object with no actions, filled with the service object</returns>
		public static PlateResource ToResource(this Plate model)
		{
			// Null in gives null out, so the collection overload turns null entries into null
			// resources.
			if (model == null) return null;

			// The vehicle maker, model and colour strings are upper-cased, so the model's values
			// must be non-null here.
			var res = new PlateResource()
			{
				CameraId = model.CameraId,
				ZoneId = model.ZoneId,
				Confidence = model.Confidence,
				Country = model.Country,
				Direction = model.Direction,
				Id = model.Id,
				Latitude = model.Latitude,
				Longitude = model.Longitude,
				OriginalCountry = model.OriginalCountry,
				OriginalPlateNumber = model.OriginalPlateNumber,
				PlateNumber = model.PlateNumber,
				Speed = model.Speed,
				Status = model.Status,
				TakenOn = model.TakenOn,

				EnvImageIds = model.EnvImageIds,
				OcrImageId = model.OcrImageId,
				Signaled = model.Signaled,
				AvgDigitsHeight = model.AvgDigitsHeight,
				MultiplateRate = model.MultiplateRate,
				ProcessingTimeOCR = model.ProcessingTimeOCR,
				CapturerId = model.CapturerId,
				CapturerType = model.CapturerType,

				// No actions are created until somebody asks for a service state
				IsAlarm = model.IsAlarm,
				BlacklistAlarm = model.BlacklistAlarm,
				KamikazeAlarm = model.KamikazeAlarm,
				ProwlingAlarm = model.ProwlingAlarm,
				SpeedAlarm = model.SpeedAlarm,
				TimeInZoneAlarm = model.TimeInZoneAlarm,
				AlarmListIds = model.AlarmListIds,

				VehicleColor = model.VehicleColor.ToUpperInvariant(),
				VehicleMaker = model.VehicleMaker.ToUpperInvariant(),
				VehicleModel = model.VehicleModel.ToUpperInvariant(),

				Crosstime = model.CrossTime,
				HasExit = model.HasExit
			};

			return res;
		}

		/// <summary>
		/// Resource to Service object
		/// </summary>
		/// <param name="resource">The resource object</param>
		/// <returns>A new service object, filled with the resource object</returns>
		public static Plate ToModel(this PlateResource resource)
		{
			// This mutates the incoming resource: each null vehicle field is set to "UNKNOWN"
			// before the copy, and the caller sees that change.
			if (resource == null) return null;
			// Fill optional parameters
			if (resource.VehicleColor == null) resource.VehicleColor = "UNKNOWN";
			if (resource.VehicleMaker == null) resource.VehicleMaker = "UNKNOWN";
			if (resource.VehicleModel == null) resource.VehicleModel = "UNKNOWN";

			// Of the alarm fields, only IsAlarm is carried over. ZoneId, the individual alarm
			// flags and AlarmListIds keep their defaults on the new Plate.
			return new Plate
			{
				Id = resource.Id,
				CameraId = resource.CameraId,
				Country = resource.Country,
				Confidence = resource.Confidence,
				Direction = resource.Direction,
				Latitude = resource.Latitude,
				Longitude = resource.Longitude,
				OriginalCountry = resource.OriginalCountry,
				OriginalPlateNumber = resource.OriginalPlateNumber,
				PlateNumber = resource.PlateNumber,
				Speed = resource.Speed,
				Status = resource.Status,
				TakenOn = resource.TakenOn,
				EnvImageIds = resource.EnvImageIds,
				OcrImageId = resource.OcrImageId,
				Signaled = resource.Signaled,
				AvgDigitsHeight = resource.AvgDigitsHeight,
				MultiplateRate = resource.MultiplateRate,
				ProcessingTimeOCR = resource.ProcessingTimeOCR,
				CapturerId = resource.CapturerId,
				CapturerType = resource.CapturerType,
				IsAlarm = resource.IsAlarm,

				VehicleColor = resource.VehicleColor.ToUpperInvariant(),
				VehicleMaker = resource.VehicleMaker.ToUpperInvariant(),
				VehicleModel = resource.VehicleModel.ToUpperInvariant(),

				CrossTime = resource.Crosstime,
				HasExit = resource.HasExit
			};
		}


		/// <summary>
		/// Maps each element in order with the single-object ToResource. A null sequence makes
		/// Select throw ArgumentNullException.
		/// </summary>
		public static List<PlateResource> ToResource(this IEnumerable<Plate> plates)
		{
			var l = plates.Select(ToResource).ToList();

			return l;
		}
}
}
