using System;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Windows.Data;
using System.Windows.Media.Imaging;

namespace Pelrarix.OpsCenter.Converters
{
    /// <summary>
    /// The image that the server hands out at a path under its URL (read with the API key of the configured
    /// credentials); of a zip, its first entry. Nothing when there is none or the server does not answer.
    /// </summary>
    public class ImageConverter : IValueConverter
    {
        public static IPelrarixPluginConfiguration Model { get; set; }

        public virtual object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return Load(value as string);
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return null;
        }

        protected static BitmapImage Load(string path)
        {
            var login = Model?.LoginCredentials;
            if (path == null || LoginCredentialHelper.IsNotValid(login))
                return null;
            try
            {
                using (var client = new WebClient())
                {
                    client.Headers.Add("X-Api-Key", login.ApiKey);
                    var data = new MemoryStream(client.DownloadData(login.URL.TrimEnd('/') + "/" + path));
                    if (path.Contains(".zip"))
                    {
                        var entry = new ZipArchive(data).Entries.FirstOrDefault();
                        if (entry == null)
                            return null;
                        data = new MemoryStream();
                        entry.Open().CopyTo(data);
                        data.Position = 0;
                    }
                    var image = new BitmapImage();
                    image.BeginInit();
                    image.CacheOption = BitmapCacheOption.OnLoad;
                    image.StreamSource = data;
                    image.EndInit();
                    return image;
                }
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
