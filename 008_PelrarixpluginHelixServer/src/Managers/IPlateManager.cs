/*
 * Contract for storing a plate from its REST resource and for saving raw image bytes with an Image
 * record, both asynchronously.
 */
using System.Threading.Tasks;
using Pelrarix.plugin.HelixServer.API.Plates;
using Pelrarix.plugin.HelixServer.Services.Images;
using Pelrarix.plugin.HelixServer.Services.Plates;

namespace Pelrarix.plugin.HelixServer.Managers
{
    public interface IPlateManager
    {
        Task<Plate> StorePlate(PlateResource plateResource);
        Task<Image> SaveImage(byte[] byteArray, Image Image);
    }
}
