using System;
using System.IO;
using System.IO.Compression;

namespace LayoutDesigner {
    /// <summary>
    /// Exports a layout as a package: its published pages and start configuration in a zip file.
    /// </summary>
    public static class Publish {
        public class PerformCCM2ExportFromLDParmeters {
            public string layoutName = "";
            public string playlistName = "";
            public string ldfile = "";
            public bool AndroidCCMPublish;
        }

        /// <summary>
        /// Publishes the layout into a temporary folder (for an Android player, else for an MP700)
        /// and writes that folder (Html\...) into zipPath, replacing the file. On False err tells why.
        /// </summary>
        public static bool PerformCCM2ExportFromLD(PerformCCM2ExportFromLDParmeters parms, string zipPath, ref string err) {
            string dir = FileIOUtils.MakeRandomTempDirectory();
            if (dir.Length == 0) {
                err = "Cannot create temporary folder";
                return false;
            }
            try {
                var options = new LayoutCanvasConversion.PublishOptionsLayout { LayoutName = parms.layoutName, PlaylistName = parms.playlistName, PublishFolder = dir };
                var wsType = parms.AndroidCCMPublish ? LayoutLib.WebsiteCreator.WebSiteTypes.WEBSITE_ANDROID : LayoutLib.WebsiteCreator.WebSiteTypes.WEBSITE_MP700;
                if (!LayoutCanvasConversion.PublishLayout(parms.ldfile, options, wsType, new LayoutCanvasConversion.PublishResults(), ref err))
                    return false;
                File.Delete(zipPath);
                ZipFile.CreateFromDirectory(dir, zipPath);
                return true;
            } catch (Exception ex) {
                err = ex.Message;
                return false;
            } finally {
                try {
                    Directory.Delete(dir, true);
                } catch {
                }
            }
        }
    }
}
