/*
 * Holds one plate entry of a list (ListId) with its active window, last detection if any, hit
 * count and free-text notes.
 */
using System;
using Pelrarix.Core.Datastore;

namespace Pelrarix.plugin.HelixServer.Services.Lists
{
    public class ListItem : ModelBase
    {
        public string Plate { get; set; }
        public int ListId { get; set; }

        public DateTime ActiveFrom { get; set; }
        public DateTime ActiveUntil { get; set; }
        public DateTime? LastDetection { get; set; }
        public int HitCount { get; set; }
        public string Description { get; set; }
        public string Comments { get; set; }
    }
}
