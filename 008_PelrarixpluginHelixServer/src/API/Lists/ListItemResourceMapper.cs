using System.Collections.Generic;
using System.Linq;
using Pelrarix.plugin.HelixServer.Services.Lists;

namespace Pelrarix.plugin.HelixServer.API.Lists
{
	/// <summary>
	/// Helper methods to connect list item services (data layer) to REST
	/// </summary>
	public static class ListItemResourceMapper
	{
		/// <summary>
		/// Service object to resource
		/// </summary>
		/// <param name="model">The service object</param>
		/// <returns>A new resource object with no actions, filled with the service object</returns>
		public static ListItemResource ToResource(this ListItem model)
		{
			if (model == null) return null;

			var res = new ListItemResource()
			{
				Description = model.Description,
				Id = model.Id,
				ActiveFrom = model.ActiveFrom,
				ActiveUntil = model.ActiveUntil,
				ListId = model.ListId,
				Comments = model.Comments,
				Plate = model.Plate,
				HitCount = model.HitCount,
				LastDetection = model.LastDetection
			};

			return res;
		}

		/// <summary>
		/// Resource to Service object
		/// </summary>
		/// <param name="resource">The resource object</param>
		/// <param name="defaultValidTime">The time that this resource will be on list</param>
		/// <returns>A new service object, filled with the resource object</returns>
		public static ListItem ToModel(this ListItemResource resource, long defaultValidTime)
		{
			if (resource == null) return null;
			var res = new ListItem
			{
				Description = resource.Description,
				Id = resource.Id,
				Plate = resource.Plate,
				Comments = resource.Comments,
				ListId = resource.ListId,
				ActiveFrom = resource.ActiveFrom,
				ActiveUntil = resource.ActiveUntil ?? resource.ActiveFrom.AddHours(defaultValidTime),
				LastDetection = resource.LastDetection,
				HitCount = resource.HitCount
			};

			return res;
		}


		/// <summary>
		/// Apply mapping to a collection of service objects
		/// </summary>
		/// <param name="plates">The plates.</param>
		/// <returns></returns>
		public static List<ListItemResource> ToResource(this IEnumerable<ListItem> plates)
		{
			var l = plates.Select(ToResource).ToList();

			return l;
		}
	}
}
