using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;
using System.Threading.Tasks;
using BeldeNix;
using MMC;
using MMCServer.MMC;
using Pelrarix.Framework.Tests;
using SyriRen;
using Xunit;

public class MMCConnectorTests
{
    // A plate read at {100, 80, 166, 152} in a 320x240 JPEG frame.
    private static AlprPlate Plate()
    {
        using (var bitmap = new Bitmap(320, 240))
        using (var jpeg = new MemoryStream())
        {
            bitmap.Save(jpeg, ImageFormat.Jpeg);
            return new AlprPlate(0)
            {
                ImageOcr = VxImage.vxCreateFromImage(jpeg.ToArray(), 0),
                PlatePosition = new[] { 100, 80, 166, 152 },
                AvgDigitsHeight = 48.6,
                RoiId = 2
            };
        }
    }

    [Fact]
    public void OverHttpItPostsTheVehicleImageWithTheTokenAndAddsTheColourToTheMakeAndModel()
    {
        var port = Loopback.FreePort();
        var requests = new List<string>();
        using (var listener = new HttpListener())
        {
            listener.Prefixes.Add($"http://127.0.0.1:{port}/");
            listener.Start();
            var server = Task.Run(() =>
            {
                foreach (var answer in new[]
                {
                    "{\"status\":\"SUCCESS\",\"response\":[{\"labels\":[{\"make\":\"SEAT\",\"model\":\"IBIZA\"}]}]}",
                    "{\"status\":\"SUCCESS\",\"response\":[{\"labels\":[{\"Category\":\"RED\",\"Confidence\":\"0.9\"}]}]}"
                })
                {
                    var context = listener.GetContext();
                    using (var body = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                        requests.Add($"{context.Request.Url.AbsolutePath} {context.Request.Headers["Authorization"]} {context.Request.ContentType}\n{body.ReadToEnd()}");
                    var bytes = Encoding.UTF8.GetBytes(answer);
                    context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                    context.Response.Close();
                }
            });

            var label = new MMCConnector("s1e2c3r4e5t6", $"http://127.0.0.1:{port}/").DoProcess(Plate()).response[0].labels[0];

            Assert.True(server.Wait(5000));
            Assert.Equal(new[] { "SEAT", "IBIZA", "RED", "0.9" }, new[] { label.make, label.model, label.ColorCategory, label.ColorConfidence });
            Assert.StartsWith("/api/classify_image/dmmr_all/ Token secret multipart/form-data; boundary=", requests[0]);
            Assert.Contains("name=\"file\"; filename=\"image.jpg\"\r\nContent-Type: image/jpeg", requests[0]);
            Assert.StartsWith("/api/classify_image/class_car-color/ Token secret multipart/form-data", requests[1]);
            Assert.Contains("name=\"_regions\"\r\n\r\n[{", requests[1]);
        }
    }

    [Fact]
    public void OverTcpItSendsThePetitionAndSplitsTheAnswerIntoMakeAndModel()
    {
        var listener = new TcpListener(IPAddress.Loopback, 0);
        listener.Start();
        MMCPetition petition = null;
        var server = Task.Run(() =>
        {
            using (var client = listener.AcceptTcpClient())
            using (var stream = client.GetStream())
            {
                var formatter = new BinaryFormatter();
                petition = (MMCPetition)formatter.Deserialize(stream);
                formatter.Serialize(stream, "SEAT_LEON_FR_");
            }
        });
        var plate = Plate();

        var label = new MMCConnector("1:1 2:0", $"127.0.0.1:{((IPEndPoint)listener.LocalEndpoint).Port}").DoProcess(plate).response[0].labels[0];

        Assert.True(server.Wait(5000));
        listener.Stop();
        Assert.Equal(new[] { "SEAT", "LEON_FR", "UNKNOWN" }, new[] { label.make, label.model, label.ColorCategory });
        Assert.Equal(ImageType.Frontal, petition.Type);
        Assert.Equal(plate.PlatePosition, petition.PlatePosition);
        Assert.Equal(48, petition.CharHeight);
        Assert.Equal(plate.ImageOcr.GetImageBytes, petition.Image);
    }

    [Fact]
    public void OverHttpAnAnswerOtherThanSuccessThrows()
    {
        var port = Loopback.FreePort();
        using (var listener = new HttpListener())
        {
            listener.Prefixes.Add($"http://127.0.0.1:{port}/");
            listener.Start();
            var server = Task.Run(() =>
            {
                var context = listener.GetContext();
                var bytes = Encoding.UTF8.GetBytes("{\"status\":\"NO_CREDIT\"}");
                context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                context.Response.Close();
            });
            var error = Record.Exception(() => new MMCConnector("s1e2c3r4e5t6", $"http://127.0.0.1:{port}").DoProcess(Plate()));
            Assert.True(server.Wait(5000));
            Assert.Contains("NO_CREDIT", error.Message);
        }
    }
}
