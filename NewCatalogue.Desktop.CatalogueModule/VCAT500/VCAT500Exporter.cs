using NewCatalogue.Desktop.CatalogueModule.Infrastructure.Options.InterfaceSettings.Models;
using NewCatalogue.Desktop.Interfaces.DataStructures;
using System;
using System.IO;
using System.Text;

namespace NewCatalogue.Desktop.CatalogueModule.VCAT500
{
    /// <summary>
    /// Writes a cart as a VCAT500 file into the folder and encoding of the interface settings.
    /// </summary>
    public class VCAT500Exporter
    {
        private readonly InterfaceSettingsModel _interfaceSettings;
        private readonly string _logFilePath;

        public VCAT500Exporter(InterfaceSettingsModel interfaceSettings, string logFilePath)
        {
            _interfaceSettings = interfaceSettings;
            _logFilePath = logFilePath;
        }

        /// <summary>
        /// ANSI is the Western European Windows code page 1252; UTF-8 is written without a byte
        /// order mark. Each export is noted in the log file when one is set.
        /// </summary>
        public void Export(ProcessContent processContent)
        {
            string vcat500 = new VCAT500Formatter().GetVCAT500String(processContent, _interfaceSettings);
            VKAT500Settings settings = _interfaceSettings.VKAT500Settings;
            Encoding encoding = settings.Encoding == VKAT500Encding.ANSI ? Encoding.GetEncoding(1252) : new UTF8Encoding(false);
            string filePath = Path.Combine(settings.VCAT500Directory, "VCAT500_" + DateTime.Now.ToString("yyyyMMdd_HHmmss_fff") + ".txt");
            File.WriteAllText(filePath, vcat500, encoding);

            if (!string.IsNullOrEmpty(_logFilePath))
            {
                File.AppendAllText(_logFilePath, DateTime.Now.ToString("yyyy.MM.dd HH:mm:ss") + ": VCAT500 export written to " + filePath + Environment.NewLine);
            }
        }
    }
}
