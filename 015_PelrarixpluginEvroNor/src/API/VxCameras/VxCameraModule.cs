/*
 * Serves the read-all endpoint for VX cameras. It loads every reader-to-device record, maps them
 * to resources, and fills each resource's Helix6Id from the camera-service camera of reader type
 * with the same PlateReaderId. The constructor requires the "Basic" claim for reads and registers
 * AllCameras as the handler.
 */
using System.Collections.Generic;
using System.Linq;
using NLog;
using Pelrarix.plugin.HelixServer.Nancy.REST;
using Pelrarix.plugin.HelixServer.Services.Cameras;

namespace Pelrarix.plugin.EvroNor.API.VxCameras
{
    public class VxCameraModule : PelrarixRestModule<VxCameraResource>
    {
        private readonly ICameraService _cameraService;
        private readonly Logger _logger;
        private readonly ReaderToDeviceService _readerToDeviceService;

        public VxCameraModule(Logger logger, ICameraService cameraService, ReaderToDeviceService readerToDeviceService)
        {
            _logger = logger;
            _readerToDeviceService = readerToDeviceService;
            _cameraService = cameraService;

            GetClaim.Add("Basic");
            GetResourceAll = AllCameras;
        }

        private List<VxCameraResource> AllCameras()
        {
            var modelCameras = _readerToDeviceService.All();
            // The mapper is called as a plain static method here. Helix6Id stays at its default 0
            // until the loop below sets it.
            var resurces = CameraResourceMapper.ToResource(modelCameras);

            var camars = _cameraService.All();
            foreach (var resource in resurces)
            {
                // No matching camera leaves Helix6Id at 0. Two reader-type cameras with the same
                // PlateReaderId make SingleOrDefault throw, which ends the whole listing.
                var camera =
                    camars.Where(s => s.PlateReaderId == resource.PlateReaderId && s.Type == CameraType.Reader)
                        .SingleOrDefault();

                if (camera != null)
                {
                    resource.Helix6Id = camera.Id;
                }
            }


            return resurces;
        }
    }
}
