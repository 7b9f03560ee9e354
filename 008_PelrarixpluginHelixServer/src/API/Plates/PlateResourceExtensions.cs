namespace Pelrarix.plugin.HelixServer.API.Plates
{
	/// <summary>
	/// Extensions for the plates resource
	/// </summary>
	public static class PlateResourceExtensions
	{
		/// <summary>
		/// Whe resource has at least one alarm active. Form example the plate has been blacklisted or speeding.
		///
		/// <br />
		/// This method does NOT check active alarms (isVisible).
		/// </summary>
		/// <param name="resource">The resource</param>
		/// <returns></returns>
		public static bool HasAnAlarm(this PlateResource resource)
		{
			return resource.BlacklistAlarm || resource.SpeedAlarm || resource.ProwlingAlarm ||
			       resource.TimeInZoneAlarm || resource.KamikazeAlarm;
		}

	}
}
