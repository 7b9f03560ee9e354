/*
 * Turns a plate and a camera list from a WPF multi-binding into the display name of the camera
 * that captured the plate, returning an empty string whenever an input is missing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Data;
using Pelrarix.OpsCenter.Resources;

namespace Pelrarix.OpsCenter.Converters
{
    public class CameraIdToNameConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (values == null || values[0] == null || values[1] == null)
            {
                return "";
            }
            PlateResource plate = values[0] as PlateResource;
            // The as casts give null for values of the wrong type, which the next check turns into
            // an empty string.
            List<VxCameraResource> cams = values[1] as List<VxCameraResource>;
            if (plate == null || cams == null)
            {
                return "";
            }
            // Takes the first camera whose Helix6Id equals the plate's CameraId, so if ids repeat,
            // the earliest in list order wins.
            VxCameraResource cam = cams.Where(x => x.Helix6Id == plate.CameraId).FirstOrDefault();
            if (cam == null)
            {
                return "";
            }
            return cam.FriendlyName;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            return null;
        }
    }
}
