using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Lists
{
	using System;

	public class ListItemResource : RestResource, IOptionalDateLimited
	{
		public string Plate { get; set; }
		public int ListId { get; set; }
		public DateTime ActiveFrom { get; set; }
		public DateTime? ActiveUntil { get; set; }

		
		/// <summary>
		/// OPTIONAL: Extra information
		/// </summary>
		public string Comments { get; set; }

		/// <summary>
		/// OPTIONAL: Info
		/// </summary>
		public string Description { get; set; }

		public int HitCount { get; set; }

		/// <summary>
		/// OPTIONAL: addition info
		/// </summary>
		public DateTime? LastDetection { get; set; }
	}
}
