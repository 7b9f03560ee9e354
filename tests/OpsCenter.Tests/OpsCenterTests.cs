using System;
using System.Linq;
using System.Threading.Tasks;
using Pelrarix.OpsCenter;
using Pelrarix.OpsCenter.Events;
using Pelrarix.OpsCenter.Resources;
using Xunit;

namespace OpsCenter.Tests
{
    [Collection("OpsCenter")]
    public class OpsCenterTests
    {
        private readonly OpsCenterHost _host;
        private readonly IHelix6Service _service;

        public OpsCenterTests(OpsCenterHost host)
        {
            _host = host;
            _service = host.Plugin.Service;
        }

        [Fact]
        public void A_login_with_the_API_key_of_a_user_stores_the_credentials_and_connects_the_live_plates_other_keys_ask_for_a_login_again()
        {
            var plugin = new Plugin();

            plugin.Login(_host.BaseUrl, "not a key");
            Assert.False(plugin.Events.Next<InvalidLoginCredentialEvent>().Logout);
            plugin.Login("", "");
            Assert.True(plugin.Events.Next<InvalidLoginCredentialEvent>().Logout);
            Assert.Empty(plugin.Host.Stored);

            plugin.Login(_host.BaseUrl + "/", _host.ApiKey);
            Assert.NotNull(plugin.Events.Next<SignalRConnectedEvent>());
            Assert.NotNull(plugin.Events.Next<ValidLoginCredentialEvent>());
            Assert.Contains("\"ApiKey\":\"" + _host.ApiKey + "\"", plugin.Host.Stored.Single());
        }

        [Fact]
        public async Task Plates_are_searched_by_camera_date_and_number_a_page_at_a_time()
        {
            var gate = (await _service.GetCameras()).Single();
            Assert.Equal(("Gate", "ds-71", _host.Camera.Id), (gate.FriendlyName, gate.EvroNorId, gate.Helix6Id));
            for (var i = 0; i < 12; i++) _host.Read("X1P" + i.ToString("00"));
            var from = DateTime.Now.AddHours(-1);
            OpsCenterHost.WaitFor(() => _service.GetPlates(gate.Helix6Id, from, null, "X1P", 1, AlarmOption.Both, AuthOption.Both).Result.TotalRecords == 12);

            var second = await _service.GetPlates(gate.Helix6Id, from, null, "X1P", 2, AlarmOption.Both, AuthOption.Both);
            Assert.Equal((2, 12, 2), (second.Page, second.TotalRecords, second.Records.Count));
            Assert.Equal("X1P05", (await _service.GetPlates(0, null, null, "X1P05", 1, AlarmOption.Both, AuthOption.Both)).Records.Single().PlateNumber);
            Assert.Equal(0, (await _service.GetPlates(gate.Helix6Id, null, from, "X1P", 1, AlarmOption.Both, AuthOption.Both)).TotalRecords);
            Assert.Equal(0, (await _service.GetPlates(gate.Helix6Id + 1, null, null, "X1P", 1, AlarmOption.Both, AuthOption.Both)).TotalRecords);
        }

        [Fact]
        public async Task List_items_are_created_edited_and_deleted()
        {
            var whitelist = (await _service.GetLists()).Single(l => l.Type == ListType.Whitelist);
            var item = new ListItemResource { ListId = whitelist.Id, Plate = "X1ITEM", Description = "visitor", ActiveFrom = DateTime.UtcNow, ActiveUntil = DateTime.UtcNow.AddDays(1) };

            Assert.True(await _service.SaveItem(item));
            item = (await _service.GetListItem(whitelist.Id, "X1ITEM", 1)).Records.Single();
            item.Description = "supplier";
            Assert.True(await _service.SaveItem(item));
            Assert.Equal("supplier", (await _service.GetListItem(0, "X1ITEM", 1)).Records.Single().Description);
            Assert.False(await _service.SaveItem(new ListItemResource { ListId = whitelist.Id, Plate = "X1ITEM2", Description = "", ActiveFrom = DateTime.UtcNow }));

            Assert.True(await _service.DeleteItem(item));
            Assert.Equal(0, (await _service.GetListItem(whitelist.Id, "X1ITEM", 1)).TotalRecords);
        }

        [Fact]
        public async Task A_plate_added_to_the_blacklist_is_an_alarm_when_read_again()
        {
            var blacklist = (await _service.GetLists()).Single(l => l.Type == ListType.Blacklist);
            Assert.True(await _service.SaveItem(new ListItemResource
            {
                ActiveFrom = DateTime.UtcNow, ActiveUntil = DateTime.UtcNow.AddHours(24), Comments = "added", Description = "added", ListId = blacklist.Id, Plate = "X1BLACK"
            }));

            _host.Read("X1BLACK");

            Assert.True(OpsCenterHost.WaitFor(() => _service.GetPlates(0, null, null, "X1BLACK", 1, AlarmOption.Alarm, AuthOption.Both).Result.TotalRecords == 1));
            Assert.Equal(0, (await _service.GetPlates(0, null, null, "X1BLACK", 1, AlarmOption.NoAlarm, AuthOption.Both)).TotalRecords);
        }

        [Fact]
        public void A_plate_read_reaches_the_plug_in_live()
        {
            _host.Read("X1LIVE");

            Assert.Equal(_host.Camera.Id, _host.Plugin.Events.Next<NewPlateEvent>(e => e.Plate.PlateNumber == "X1LIVE")?.Plate.CameraId);
        }
    }
}
