using System;
using System.Globalization;
using Pelrarix.OpsCenter.Resources;

namespace Pelrarix.OpsCenter.Converters
{
    /// <summary>The image of a plate read: the server hands it out in its plates' image export filtered by the plate's id.</summary>
    public class PlateImageConverter : ImageConverter
    {
        public override object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            var plate = value as PlateResource;
            return plate == null ? null : Load("api/plate/images.zip?filterKey=%5B%22plateId%22%5D&filterValue=%5B%22" + plate.Id + "%22%5D");
        }
    }
}
