/*
 * Records a stored image: its file path, timestamp and camera, the plate row it is linked to, and
 * a Protected flag; SHA holds the lowercase hex SHA-256 of the file once the integrity check fills
 * it.
 */
using System;
using System.Collections.Generic;
using Marr.Data;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Images
{
    public class Image : ModelBase
    {
        public DateTime Timestamp { get; set; }
        public bool IsEnvironment { get; set; }
        public int CameraId { get; set; }
        public bool Protected { get; set; }
        public string Path { get; set; }
        public int PlateId { get; set; }
        public LazyLoaded<Cameras.Camera> Camera { get; set; }
        public string SmallPlatePath { get; set; }
        public List<int> PlatePosition { get; set; }
        public string SHA { get; set; }
    }
}
