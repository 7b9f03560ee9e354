using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using Newtonsoft.Json;
using Pelrarix.Common.EnvironmentInfo;
using Pelrarix.Core.Messaging.Commands;
using Pelrarix.plugin.HelixServer.Jobs.Commands;

namespace Pelrarix.plugin.HelixServer.Nancy.REST
{
    /// <summary>
    /// The exports' temp folder (Temp in the data folder), emptied of the files older than an hour by
    /// DeleteExportTempsCommand, and the CSV form of an export.
    /// </summary>
    public class ResourceExporter : IResourceExporter, IExecute<DeleteExportTempsCommand>
    {
        private readonly string _tempFolder;

        public ResourceExporter(IAppFolderInfo appFolderInfo)
        {
            _tempFolder = Path.Combine(appFolderInfo.AppDataFolder, "Temp");
        }

        public string GetTempFolder()
        {
            Directory.CreateDirectory(_tempFolder);
            return _tempFolder;
        }

        public void Execute(DeleteExportTempsCommand message, CancellationToken cancellationToken)
        {
            foreach (var file in Directory.GetFiles(GetTempFolder()).Where(f => File.GetLastWriteTimeUtc(f) < DateTime.UtcNow.AddHours(-1)))
            {
                File.Delete(file);
            }
        }

        /// <summary>
        /// One line per record, fields separated by ';' (as the uploads read them), under a header of the property
        /// names; dates in ISO 8601, lists in JSON.
        /// </summary>
        public static void WriteCsv<T>(IEnumerable<T> records, string file)
        {
            var properties = typeof(T).GetProperties().Where(p => !p.IsDefined(typeof(JsonIgnoreAttribute), true)).ToList();
            var lines = new[] { string.Join(";", properties.Select(p => p.Name)) }
                .Concat(records.Select(r => string.Join(";", properties.Select(p => Field(p.GetValue(r, null))))));
            File.WriteAllLines(file, lines);
        }

        private static string Field(object value)
        {
            if (value is DateTime) return ((DateTime)value).ToString("o");
            if (value is IEnumerable && !(value is string)) return JsonConvert.SerializeObject(value);
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }
    }
}
