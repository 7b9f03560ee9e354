/*
 * Converts between the stored ReaderToDeviceModel records and the VxCameraResource objects
 * returned by the REST module, copying Id, PlateReaderId, FriendlyName and EvroNorId one field at
 * a time. A null input maps to null. Helix6Id has no model counterpart and DeviceId has no
 * resource counterpart, so a round trip through both methods drops both values.
 */
using System.Collections.Generic;
using System.Linq;

namespace Pelrarix.plugin.EvroNor.API.VxCameras
{
    public static class CameraResourceMapper
    {
        public static VxCameraResource ToResource(this ReaderToDeviceModel model)
        {
            if (model == null)
                return null;

            return new VxCameraResource
            {
                Id = model.Id,
                PlateReaderId = model.PlateReaderId,
                FriendlyName = model.FriendlyName,
                EvroNorId = model.EvroNorId
            };
        }

        public static ReaderToDeviceModel ToModel(this VxCameraResource resource)
        {
            if (resource == null)
                return null;

            return new ReaderToDeviceModel
            {
                Id = resource.Id,
                PlateReaderId = resource.PlateReaderId,
                FriendlyName = resource.FriendlyName,
                EvroNorId = resource.EvroNorId
            };
        }

        /// <summary>
        /// Each element goes through the single-item overload, so a null element becomes a null
        /// entry in the list instead of being skipped.
        /// </summary>
        public static List<VxCameraResource> ToResource(this IEnumerable<ReaderToDeviceModel> cameras)
        {
            return cameras.Select(ToResource).ToList();
        }
    }
}
