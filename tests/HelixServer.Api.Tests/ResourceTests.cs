using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Threading.Tasks;
using Newtonsoft.Json.Linq;
using Xunit;

namespace HelixServer.Api.Tests
{
    [Collection("Api")]
    public class ResourceTests
    {
        private readonly ApiHost _host;

        public ResourceTests(ApiHost host)
        {
            _host = host;
        }

        /// <summary>
        /// A resource of the API: a valid new one (from the IDs made before it), a property to change, an invalid one;
        /// whether its model stays, inactive, once deleted.
        /// </summary>
        private class Row
        {
            public string Name;
            public Func<Dictionary<string, int>, object> Valid;
            public string Property;
            public object NewValue;
            public Func<Dictionary<string, int>, object> Invalid;
            public bool KeptInactive;
        }

        [Fact]
        public async Task Each_simple_resource_is_created_listed_read_updated_and_deleted_and_an_invalid_one_is_refused()
        {
            var now = DateTime.UtcNow;
            var rows = new List<Row>
            {
                new Row { Name = "timeframe", Property = "description", NewValue = "Nights 2",
                    Valid = ids => new { description = "Nights", ignoreYear = true, startDay = 1, stopDay = 31, startHour = 22, stopHour = 23, stopMinute = 59, daysOfWeek = new[] { 0, 1 }, months = new[] { 1, 2 } },
                    Invalid = ids => new { description = "Nights", ignoreYear = true, startDay = 1, stopDay = 31, daysOfWeek = new[] { 0 }, months = new int[0] } },
                new Row { Name = "authexpression", Property = "description", NewValue = "Starts with B",
                    Valid = ids => new { description = "Starts with A", regExpression = "^A" },
                    Invalid = ids => new { description = "Broken", regExpression = "(" } },
                new Row { Name = "schedule", Property = "global", NewValue = true,
                    Valid = ids => new { description = "Nights", activeFrom = now, activeUntil = now.AddYears(1), timeFrameIds = new[] { ids["timeframe"] }, authExpressionIds = new[] { ids["authexpression"] } },
                    Invalid = ids => new { description = "Nights", activeFrom = now, activeUntil = now.AddYears(-1), timeFrameIds = new[] { ids["timeframe"] }, authExpressionIds = new int[0] } },
                new Row { Name = "zone", Property = "name", NewValue = "Gate B",
                    Valid = ids => new { name = "Gate", parentZoneId = 1, scheduleIds = new[] { ids["schedule"] }, userIds = new int[0] },
                    Invalid = ids => new { name = " ", scheduleIds = new int[0], userIds = new[] { 999 } } },
                new Row { Name = "camera", KeptInactive = true, Property = "name", NewValue = "Gate camera B",
                    Valid = ids => new { name = "Gate camera", plateReaderId = 2, zoneId = ids["zone"] },
                    Invalid = ids => new { name = "Gate camera", plateReaderId = 2, zoneId = 999 } },
                new Row { Name = "section", Property = "maximumSeconds", NewValue = 20,
                    Valid = ids => new { name = "Road", distance = 500, maximumSeconds = 10, entranceCameraId = 1, exitCameraId = ids["camera"] },
                    Invalid = ids => new { name = "Road", distance = 0, maximumSeconds = 10, entranceCameraId = 1, exitCameraId = 3 } },
                new Row { Name = "aforo", Property = "maxCount", NewValue = 20,
                    Valid = ids => new { name = "Parking", entranceCameraIds = new[] { 1 }, exitCameraIds = new[] { ids["camera"] }, resetTime = now, maxCount = 10, maxMinutesInZone = 60, maxSearchTime = 60 },
                    Invalid = ids => new { name = "Parking", entranceCameraIds = new int[0], exitCameraIds = new[] { 3 }, resetTime = now, maxMinutesInZone = 60, maxSearchTime = 60 } },
                new Row { Name = "platelist", Property = "color", NewValue = "#00ff00",
                    Valid = ids => new { name = "Stolen", color = "#ff0000", userIds = new int[0], zoneId = ids["zone"] },
                    Invalid = ids => new { name = "Stolen", color = "nocolour", userIds = new int[0], zoneId = 1 } },
                new Row { Name = "listitem", Property = "description", NewValue = "Found",
                    Valid = ids => new { listId = ids["platelist"], plate = "AB1234", description = "Stolen car", activeFrom = now, activeUntil = now.AddYears(1) },
                    Invalid = ids => new { listId = ids["platelist"], plate = "", description = "Stolen car", activeFrom = now } },
                new Row { Name = "authorization", Property = "comments", NewValue = "Twice a week",
                    Valid = ids => new { plate = "AB1234", activeFrom = now, activeUntil = now.AddYears(1), description = "Visitor", comments = "", zoneSchedules = new[] { new { zoneId = ids["zone"], scheduleIds = new[] { ids["schedule"] } } } },
                    Invalid = ids => new { plate = "AB1234", activeFrom = now, activeUntil = now.AddYears(1), description = "Visitor", zoneSchedules = new[] { new { zoneId = 1, scheduleIds = new[] { ids["schedule"] } } } } },
                new Row { Name = "actuator", Property = "port", NewValue = 8081,
                    Valid = ids => new { description = "Barrier", type = "AxisController", ip = "127.0.0.1", port = 80, user = "", password = "", channel = 1, period = 1 },
                    Invalid = ids => new { description = "Barrier", type = "NoController", ip = "127.0.0.1" } },
                new Row { Name = "actuatorlink", Property = "eventType", NewValue = 1,
                    Valid = ids => new { cameraId = ids["camera"], actuatorsId = new[] { ids["actuator"] }, eventType = 0 },
                    Invalid = ids => new { cameraId = 999, actuatorsId = new[] { ids["actuator"] } } },
                new Row { Name = "user", KeptInactive = true, Property = "firstName", NewValue = "Ann",
                    Valid = ids => new { username = "operator", password = "pw", claims = new[] { "Plates" }, language = "en" },
                    Invalid = ids => new { username = "operator2", password = "pw", claims = new[] { "Plates" }, language = "xx" } },
            };

            var ids = new Dictionary<string, int>();
            using (var admin = _host.Admin())
            {
                foreach (var row in rows)
                {
                    var path = "api/" + row.Name;
                    var created = await admin.Send(HttpMethod.Post, path, row.Valid(ids), HttpStatusCode.Created);
                    var id = (int)created["id"];
                    ids[row.Name] = id;
                    Assert.True(id > 0, row.Name);
                    await admin.Send(HttpMethod.Post, path, row.Invalid(ids), HttpStatusCode.BadRequest);

                    var list = await admin.Get(path + "?page=1&pageSize=1&sortKey=id&sortDir=desc");
                    if (list is JArray)
                    {
                        Assert.Contains(id, list.Select(r => (int)r["id"]));
                    }
                    else
                    {
                        Assert.Equal(id, (int)list["records"].Single()["id"]);
                        Assert.Equal(1, (int)list["pageSize"]);
                    }

                    await admin.Get(path + "/99999", HttpStatusCode.NotFound);
                    var resource = (JObject)await admin.Get(path + "/" + id);
                    resource[row.Property] = JToken.FromObject(row.NewValue);
                    await admin.Send(HttpMethod.Put, path + "/" + id, resource, HttpStatusCode.Accepted);
                    Assert.Equal(JToken.FromObject(row.NewValue), (await admin.Get(path + "/" + id))[row.Property]);
                }

                var filtered = await admin.Get("api/listitem?page=1&pageSize=10&" + Http.Filter(("plate", "AB*")));
                Assert.Equal(ids["listitem"], (int)filtered["records"].Single()["id"]);
                filtered = await admin.Get("api/authorization?page=1&pageSize=10&" + Http.Filter(("plate", "XY")));
                Assert.Empty(filtered["records"]);

                var userKey = (string)(await admin.Get("api/user/" + ids["user"]))["apiKey"];
                foreach (var row in Enumerable.Reverse(rows))
                {
                    await admin.Send(HttpMethod.Delete, "api/" + row.Name + "/" + ids[row.Name]);
                    if (!row.KeptInactive) Assert.DoesNotContain(ids[row.Name], (await admin.Get("api/" + row.Name)).Select(r => (int)r["id"]));
                }
                using (var deleted = _host.Client(userKey))
                {
                    await deleted.Get("api/zone", HttpStatusCode.Unauthorized);
                }
            }
        }
    }
}
