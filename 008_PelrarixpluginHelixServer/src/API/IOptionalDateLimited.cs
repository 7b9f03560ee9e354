/*
 * Date-limited contract whose ActiveUntil is nullable while ActiveFrom stays required.
 */
using System;

namespace Pelrarix.plugin.HelixServer.API
{
	public interface IOptionalDateLimited
	{
		DateTime ActiveFrom { get; set; }
		DateTime? ActiveUntil { get; set; }
	}
}
