/*
 * Carries an image's timestamp, camera, plate link, protection flag, file presence and SHA between
 * the REST modules and their clients.
 */
using System;
using System.Collections.Generic;
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Plates
{
	public class ImageResource:RestResource
	{
		public ImageResource()
		{
			
		}
		public DateTime Timestamp { get; set; }
		public int CameraId { get; set; }
		public bool Protected { get; set; }
		public int PlateId { get; set; }
		public List<int> PlatePosition { get; set; }
		public bool HasFile { get; set; }
		public string SHA { get; set; }
	}
}
