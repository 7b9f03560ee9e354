/*
 * Carries an aforo's settings and running count over the REST API. AforoResourceMapper copies
 * every field to and from the service's Aforo model.
 */
using System;
using System.Collections.Generic;
using Pelrarix.plugin.HelixServer.Nancy.REST;

namespace Pelrarix.plugin.HelixServer.API.Aforos
{
    /// <inheritdoc />
    public class AforoResource : RestResource
    {
        public string Name { get; set; }

        public List<int> EntranceCameraIds { get; set; }

        public List<int> ExitCameraIds { get; set; }

        public int Count { get; set; }

        public DateTime ResetTime { get; set; }

        public int MaxCount { get; set; }

        public bool IgnoreCarDirection { get; set; }
        /// <summary>
        /// AforoModule only accepts values from 1 to 1440.
        /// </summary>
        public int MaxMinutesInZone { get; set; }
        public bool TimeInZoneAlarm { get; set; }
        public bool Crosstime { get; set; }
        public int MaxSearchTime { get; set; }
    }
}
