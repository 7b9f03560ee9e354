using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Services.Plates;

namespace Pelrarix.plugin.HelixServer.API.Plates
{
	using System;
	using System.Collections.Generic;

	public class PlateResource : RestResource
	{
		public int CameraId { get; set; }
		
		/// <summary>
		/// Optional link to the zone making this read. Is null if no zone has been associated to the camera when processing this plate.
		/// </summary>
		public int? ZoneId { get; set; }

		/// <summary>
		/// The name of the camera -a shortcut for camera-based listing, avoiding the need to do a full JOIN SQL
		/// </summary>
		public string CameraName { get; set; }

		/// <summary>
		/// The latitude of where the plate was taken. Not always available: it depends on the source of the plate.
		/// </summary>
		public double? Latitude { get; set; }
		/// <summary>
		/// The longitude of where the plate was taken. Not always available: it depends on the source of the plate.
		/// </summary>
		public double? Longitude { get; set; }

		public string PlateNumber { get; set; }

		/// <summary>
		/// The raw PlateNumber before correction was applied
		/// </summary>
		public string OriginalPlateNumber { get; set; }

		public string Country { get; set; }
		/// <summary>
		/// The raw country before correction was applied
		/// </summary>
		public string OriginalCountry { get; set; }

		/// <summary>
		/// When the plate was taken
		/// </summary>
		public DateTime TakenOn { get; set; }

		public VehicleStatus Status { get; set; }

		public VehicleDirection Direction { get; set; }

		public double Speed { get; set; }

		public int Confidence { get; set; }

		/// <summary>
		/// The Image IDs related to the whole scene that's important to the plate or set of plates
		/// </summary>
		public List<int> EnvImageIds { get; set; }

		/// <summary>
		/// The Image ID of the image to be used as the OCR evidence, or Corrected evidence plate
		/// </summary>
		public int OcrImageId { get; set; }

		public bool Signaled { get; set; }
		public double AvgDigitsHeight { get; set; }
		public int MultiplateRate { get; set; }
		public double ProcessingTimeOCR { get; set; }
		/// <summary>
		/// The ID of the camera, ATS, road zone or virtual camera that captured or signaled this plate
		/// </summary>
		public string CapturerId { get; set; }
		/// <summary>
		/// The type of device that captured or signaled this plate (ATS, LDWS,CAM,Virtual, etc)
		/// </summary>
		public string CapturerType { get; set; }
		/// <summary>
		/// An Alarm has been raised by this plate
		/// </summary>
		public bool IsAlarm { get; set; }
		/// <summary>
		/// An alarm for the plate in a road camera for a kamikaze vehicle has been produced
		/// </summary>
		public bool KamikazeAlarm { get; set; }
		/// <summary>
		/// An alarm for the plate in a road camera for exceeded time zone has been produced
		/// </summary>
		public bool TimeInZoneAlarm { get; set; }
		/// <summary>
		/// An alarm for the plate in a road camera for being in a blacklist has been produced
		/// </summary>
		public bool BlacklistAlarm { get; set; }
		/// <summary>
		/// List of IDs of all lists that matched when this plate was analyzed.
		/// </summary>
		public List<int> AlarmListIds { get; set; }
		/// <summary>
		/// An alarm for the plate in a road camera for speeding has been produced
		/// </summary>
		public bool SpeedAlarm { get; set; }
		/// <summary>
		/// An alarm for the plate in a road camera for prowling has been produced
		/// </summary>
		public bool ProwlingAlarm { get; set; }
		/// <summary>
		/// The reported maker of this vehicle
		/// </summary>
		public string VehicleMaker { get; set; }
		/// <summary>
		/// The reported model of this vehicle
		/// </summary>
		public string VehicleModel { get; set; }
		/// <summary>
		/// The reported color of this vehicle
		/// </summary>
		public string VehicleColor { get; set; }

		public double Crosstime { get; set; }
		public bool HasExit { get; set; }
	}
}
