/*
 * Maps the plugin's entities to database tables and relations for the Marr.Data mapper. Map first
 * registers converters for embedded-document types. It then binds each entity to its table and
 * declares foreign-key relations: camera to zone, image to camera, plate to OCR image, plate list
 * to zone and audit to user. Plates load their environment images lazily by plate id, and
 * schedules lazily load their time frames and auth expressions from id lists stored on the
 * schedule. Every registration goes through one static FluentMappings instance and the global
 * MapRepository.
 */
using System.Collections.Generic;
using System.Linq;
using FluentMigrator;
using Marr.Data;
using Marr.Data.Mapping;
using Newtonsoft.Json;
using Pelrarix.Core.Datastore;
using Pelrarix.Core.Datastore.Converters;
using Pelrarix.Core.Datastore.Extensions;
using Pelrarix.plugin.HelixServer.Services.Cameras;
using Pelrarix.plugin.HelixServer.Services.Images;
using Pelrarix.plugin.HelixServer.Services.Lists;
using Pelrarix.plugin.HelixServer.Services.Plates;
using Pelrarix.plugin.HelixServer.Services.Schedules;
using Pelrarix.plugin.HelixServer.Services.Authentication;
using Pelrarix.plugin.HelixServer.Services.Audits;
using Pelrarix.plugin.HelixServer.Services.Zones;
using Pelrarix.plugin.HelixServer.Services.Aforos;
using Pelrarix.plugin.HelixServer.Services.Pushbullet;
using Pelrarix.plugin.HelixServer.Services.Sections;

namespace Pelrarix.plugin.HelixServer
{
    public static class TableMapping
    {
        private static readonly FluentMappings Mapper = new FluentMappings(true);

        public static void Map()
        {
            // A single ZoneSchedulesTag, lists of them and lists of PushbulletDevice are all given
            // EmbeddedDocumentConverter, and this happens before any entity is mapped.
            MapRepository.Instance.RegisterTypeConverter(typeof(ZoneSchedulesTag), new EmbeddedDocumentConverter());
            MapRepository.Instance.RegisterTypeConverter(typeof(List<ZoneSchedulesTag>), new EmbeddedDocumentConverter());
            MapRepository.Instance.RegisterTypeConverter(typeof(List<PushbulletDevice>), new EmbeddedDocumentConverter());

            //users
            Mapper.Entity<User>().RegisterModel("Users").Ignore(s => s.NiceName);

            //zones
            Mapper.Entity<Zone>().RegisterModel("Zones");

            //cameras
            Mapper.Entity<Camera>().RegisterModel("Cameras").Relationship().HasOne(c => c.Zone, c => c.ZoneId);

            //images
            Mapper.Entity<Image>().RegisterModel("Images").Relationship().HasOne(x => x.Camera, x => x.CameraId);

            //Plates
            Mapper.Entity<Plate>()
                .RegisterModel("Plates")
                .Relationship().HasOne(x => x.OcrImage, x => x.OcrImageId)
                .For("EnvImages")
                .LazyLoad(
                (db, p) => db.Query<Image>().Where(i => i.PlateId == p.Id && i.IsEnvironment == true).ToList(30),
                    p => p.EnvImageIds.Count > 0);

            // List items get a table with no relationship declared, unlike plate lists, which
            // relate to their zone.
            Mapper.Entity<ListItem>().RegisterModel("ListItems");

            //lists
            Mapper.Entity<PlateList>().RegisterModel("PlateLists")
                .Relationship().HasOne(x => x.Zone, x => x.ZoneId);

            //schedules
            Mapper.Entity<TimeFrame>().RegisterModel("TimeFrames");
            Mapper.Entity<AuthExpression>().RegisterModel("AuthExpressions");
            // Both lazy loads query their table and then keep only the rows whose Id appears in
            // the schedule's matching id list. For example, TimeFrameIds [2, 5] yields the time
            // frames with ids 2 and 5. A load is skipped when its id list is empty.
            Mapper.Entity<Schedule>().RegisterModel("Schedules").Relationship().For("TimeFrames").LazyLoad(
                (db, schedule) => 
                    db.Query<TimeFrame>()
                        .ToList(30)
                        .Where(x => schedule.TimeFrameIds.Contains(x.Id))
                        .ToList(),
                schedule => schedule.TimeFrameIds.Count > 0).For("AuthExpressions").LazyLoad(
                (db, schedule) => 
                    db.Query<AuthExpression>()
                        .ToList(30)
                        .Where(x => schedule.AuthExpressionIds.Contains(x.Id))
                        .ToList(),
                schedule => schedule.AuthExpressionIds.Count > 0);
            Mapper.Entity<Authorization>().RegisterModel("Authorizations");

            //audit
            Mapper.Entity<Audit>().RegisterModel("Audit")
                .Relationship().HasOne(x => x.User, x => x.UserId);

            //aforo
            Mapper.Entity<Aforo>().RegisterModel("Aforos");

            //sections
            Mapper.Entity<Section>().RegisterModel("Sections");

            //aforo
            Mapper.Entity<AforoHistory>().RegisterModel("AforoHistory");
        }
    }
}
