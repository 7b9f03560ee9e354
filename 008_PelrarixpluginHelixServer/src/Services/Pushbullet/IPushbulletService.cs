/*
 * Pushbullet access: it lists the devices of an account and sends a notification to chosen
 * devices, with the API key passed on every call.
 */
using System.Collections.Generic;
using System.Threading.Tasks;

namespace Pelrarix.plugin.HelixServer.Services.Pushbullet
{
    /// <summary>
    /// The member names are lowercase, so ToString on these values also gives lowercase text.
    /// </summary>
    public enum PushTypes {
        note,
        file,
        link
    }

    public interface IPushbulletService
    {
        Task<List<PushbulletDevice>> GetDevices(string apiKey);
        Task SendNotification(string apiKey, List<string> devices, string title, string body, string path);
    }
}
