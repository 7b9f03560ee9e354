/*
 * Contract for items active between two required DateTime bounds.
 */
using System;

namespace Pelrarix.plugin.HelixServer.API
{
	public interface IDateLimited
	{
		DateTime ActiveFrom { get; set; }
		DateTime ActiveUntil { get; set; }
	}
}
