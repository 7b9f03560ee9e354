/*
 * Stored record for a named section: its distance, a maximum number of seconds, and entrance and
 * exit camera ids.
 */
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Sections
{
	public class Section : ModelBase
	{
		public string Name { get; set; }
		public int Distance { get; set; }
		public int MaximumSeconds { get; set; }
		public int EntranceCameraId { get; set; }
		public int ExitCameraId { get; set; }
	}
}
