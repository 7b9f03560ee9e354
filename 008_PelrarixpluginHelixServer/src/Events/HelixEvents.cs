using System;
using System.Collections.Generic;
using Pelrarix.Common.Messaging;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.Services.Plates;

namespace Pelrarix.plugin.HelixServer.Events
{
    /// <summary>The web API is listening: first-start seeding runs.</summary>
    public class APIStartedEvent : IEvent
    {
    }

    public class HelixConfigSavedEvent : IEvent
    {
    }

    public class BlacklistEvent : IEvent
    {
        public BlacklistEvent(int plateId, int listItemId)
        {
            PlateId = plateId;
            ListItemId = listItemId;
        }

        public int PlateId { get; private set; }
        public int ListItemId { get; private set; }
    }

    public class SpeedEvent : IEvent
    {
        public SpeedEvent(int plateId, int zoneId)
        {
            PlateId = plateId;
            ZoneId = zoneId;
        }

        public int PlateId { get; private set; }
        public int ZoneId { get; private set; }
    }

    public class ProwlingEvent : IEvent
    {
        public ProwlingEvent(int plateId, int zoneId, int times)
        {
            PlateId = plateId;
            ZoneId = zoneId;
            Times = times;
        }

        public int PlateId { get; private set; }
        public int ZoneId { get; private set; }
        public int Times { get; private set; }
    }

    public class KamikazeEvent : IEvent
    {
        public KamikazeEvent(int plateId, int zoneId)
        {
            PlateId = plateId;
            ZoneId = zoneId;
        }

        public int PlateId { get; private set; }
        public int ZoneId { get; private set; }
    }

    public class TimeInZoneEvent : IEvent
    {
        public TimeInZoneEvent(int plateId, int aforoId, DateTime entranceTime)
        {
            PlateId = plateId;
            AforoId = aforoId;
            EntranceTime = entranceTime;
        }

        public int PlateId { get; private set; }
        public int AforoId { get; private set; }
        public DateTime EntranceTime { get; private set; }
    }

    public class ListModifiedEvent : IEvent
    {
        public ListModifiedEvent(int listId)
        {
            ListId = listId;
        }

        public int ListId { get; private set; }
    }

    public class ListItemModifiedEvent : IEvent
    {
        public ListItemModifiedEvent(ListItem item)
        {
            Item = item;
        }

        public ListItem Item { get; private set; }
    }

    public class PlateAddedEvent : IEvent
    {
        public PlateAddedEvent(Plate plate)
        {
            Plate = plate;
        }

        public Plate Plate { get; private set; }
    }

    public class PlateNumberModifiedEvent : IEvent
    {
        public PlateNumberModifiedEvent(Plate oldPlate, Plate newPlate)
        {
            OldPlate = oldPlate;
            NewPlate = newPlate;
        }

        public Plate OldPlate { get; private set; }
        public Plate NewPlate { get; private set; }
    }

    public class PublishAforoChangesEvent : IEvent
    {
        public PublishAforoChangesEvent(int aforoId, int zoneId)
        {
            AforoId = aforoId;
            ZoneId = zoneId;
        }

        public int AforoId { get; private set; }
        public int ZoneId { get; private set; }
    }

    public class PublishPlateChangesEvent : IEvent
    {
        public PublishPlateChangesEvent(int plateId, int zoneId)
        {
            PlateId = plateId;
            ZoneId = zoneId;
        }

        public int PlateId { get; private set; }
        public int ZoneId { get; private set; }
    }

    public class UserDeletedEvent : IEvent
    {
        public UserDeletedEvent(int userId)
        {
            UserId = userId;
        }

        public int UserId { get; private set; }
    }

    public class UsersRightsModifiedEvent : IEvent
    {
        public UsersRightsModifiedEvent(List<int> userIds)
        {
            UserIds = userIds;
        }

        public List<int> UserIds { get; private set; }
    }

    public class PlateAuthorizedEvent : IEvent
    {
        public PlateAuthorizedEvent(int plateId, int zoneId)
        {
            PlateId = plateId;
            ZoneId = zoneId;
        }

        public int PlateId { get; private set; }
        public int ZoneId { get; private set; }
    }

    public class PlateNotAuthorizedEvent : IEvent
    {
        public PlateNotAuthorizedEvent(int plateId, int zoneId)
        {
            PlateId = plateId;
            ZoneId = zoneId;
        }

        public int PlateId { get; private set; }
        public int ZoneId { get; private set; }
    }
}
