using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using LayoutLib;

namespace LayoutDesigner {
    /// <summary>
    /// Publishes a layout design, or a kiosk project of several pages, as the player's web pages:
    /// PublishFolder\Html gets each page (WebSafeName(layout).html, for a project
    /// WebSafeName(project)_WebSafeName(page).html) with its files, and the start configuration
    /// WebSafeName(name)_config.json the player is started with (PLAY_QS_LAYOUT). The results list
    /// the files of the host's media the pages show, which go to the player's media folders.
    /// </summary>
    public static class LayoutCanvasConversion {
        public class PublishOptionsLayout {
            public string LayoutName = "";
            public string PlaylistName = "";
            public string PublishFolder = "";
        }

        public class PublishOptionsProject {
            public string LayoutName = "";
            public string HtmlTitle = "";
            public string PlaylistName = "";
            public string PublishFolder = "";
            public string PublishType = "";
        }

        public class PublishResults {
            public List<MediaItem> MediaItems = new List<MediaItem>();
            public string StartConfigFile = "";
        }

        static readonly string[] ImageExtensions = { ".jpg", ".jpeg", ".png", ".gif", ".bmp" };
        static readonly string[] MusicExtensions = { ".mp3", ".wav", ".wma", ".aac", ".m4a", ".ogg" };

        /// <summary>
        /// designFile is the design's file, or the design itself when it starts with "&lt;?xml". On
        /// False err tells why.
        /// </summary>
        public static bool PublishLayout(string designFile, PublishOptionsLayout options, PublishResults results, ref string err) {
            return PublishLayout(designFile, options, WebsiteCreator.WebSiteTypes.WEBSITE_ANDROID, results, ref err);
        }

        internal static bool PublishLayout(string designFile, PublishOptionsLayout options, WebsiteCreator.WebSiteTypes wsType, PublishResults results, ref string err) {
            string design = ReadDesign(designFile, ref err);
            if (design == null)
                return false;
            LayoutCanvas lc = LayoutCanvas.DeSerialize(design);
            if (lc == null) {
                err = "Not a layout design: " + designFile;
                return false;
            }
            string name = WebsiteUtil.WebSafeName(options.LayoutName);
            return WritePage(lc, name, "", options.LayoutName, options.PublishFolder, wsType, results, ref err)
                && WriteStartConfig(options.PublishFolder, name, options.LayoutName, name + ".html", options.PlaylistName, results, ref err);
        }

        /// <summary>
        /// projectFile holds the project's pages (root LayoutProject, one Page element per serialized
        /// canvas); the first page is where the player starts. On success startFile is the full path
        /// of the start configuration, on False the reason.
        /// </summary>
        public static bool PublishProject(string projectFile, PublishOptionsProject options, PublishResults results, ref string startFile) {
            string err = "";
            string text = ReadDesign(projectFile, ref err);
            List<LayoutCanvas> pages = null;
            try {
                if (text != null)
                    pages = XDocument.Parse(text).Root.Elements("Page").Select(p => LayoutCanvas.DeSerialize(p.Value)).ToList();
            } catch (Exception ex) {
                err = ex.Message;
            }
            if (pages == null || pages.Count == 0 || pages.Contains(null)) {
                startFile = err.Length > 0 ? err : "Not a project file: " + projectFile;
                return false;
            }
            string name = WebsiteUtil.WebSafeName(options.LayoutName);
            foreach (LayoutCanvas lc in pages) {
                if (!WritePage(lc, name, WebsiteUtil.WebSafeName(lc.CanvasName), options.HtmlTitle, options.PublishFolder, WebsiteCreator.WebSiteTypes.WEBSITE_ANDROID, results, ref err)) {
                    startFile = err;
                    return false;
                }
            }
            try {
                Directory.CreateDirectory(Path.Combine(options.PublishFolder, "Config"));
            } catch (Exception ex) {
                startFile = ex.Message;
                return false;
            }
            if (!WriteStartConfig(options.PublishFolder, name, options.LayoutName, name + "_" + WebsiteUtil.WebSafeName(pages[0].CanvasName) + ".html", options.PlaylistName, results, ref err)) {
                startFile = err;
                return false;
            }
            startFile = Path.Combine(options.PublishFolder, "Html", results.StartConfigFile);
            return true;
        }

        /// <summary>The design text, or null with err set when its file cannot be read.</summary>
        internal static string ReadDesign(string designFile, ref string err) {
            if (designFile.StartsWith("<?xml"))
                return designFile;
            if (!File.Exists(designFile)) {
                err = "Design file not found: " + designFile;
                return null;
            }
            string text = FileUtils.FileToString(designFile, ref err);
            return text.Length > 0 ? text : null;
        }

        static bool WritePage(LayoutCanvas lc, string baseName, string pageName, string title, string folder, WebsiteCreator.WebSiteTypes wsType, PublishResults results, ref string err) {
            string htmlDir = Path.Combine(folder, "Html");
            try {
                Directory.CreateDirectory(htmlDir);
            } catch (Exception ex) {
                err = ex.Message;
                return false;
            }
            WebsiteDef wd = new WebsiteDef { wsType = wsType, baseName = baseName, PageName = pageName, HtmlTitle = title, Width = lc.CanvasWidth, Height = lc.CanvasHeight };
            AddMedia(results.MediaItems, lc.BackgroundImage.FileName);
            AddZoneMedia(lc.LayoutZones, results.MediaItems);
            return new WebsiteCreator().GenerateWebSite(lc, wd, htmlDir, ref err);
        }

        static bool WriteStartConfig(string folder, string name, string title, string startPage, string playlist, PublishResults results, ref string err) {
            results.StartConfigFile = name + "_config.json";
            string json = string.Format("{{\"name\": {0}, \"start_page\": {1}, \"playlist\": {2}}}", Js(title), Js(startPage), Js(playlist));
            return FileUtils.StringToFile(json, Path.Combine(folder, "Html", results.StartConfigFile), ref err);
        }

        static string Js(string s) {
            return "\"" + (s ?? "").Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"";
        }

        /// <summary>The files the zones name: their external references and image zones' images, also inside change areas.</summary>
        static void AddZoneMedia(IEnumerable<LayoutZone> zones, List<MediaItem> items) {
            foreach (LayoutZone z in zones) {
                if (z is IExternalReferences er)
                    foreach (ExternalFileRef r in er.GetExternalRefs())
                        AddMedia(items, r.FileName);
                if (z is LZImage img)
                    AddMedia(items, img.ImageFile.FileName);
                if (z is LZChangeArea ca)
                    foreach (LZMultiZone mz in ca.ChangeAreas)
                        AddZoneMedia(mz.LayoutZones, items);
            }
        }

        /// <summary>Lists a file once, typed by its extension as image, music or else video.</summary>
        static void AddMedia(List<MediaItem> items, string file) {
            if (string.IsNullOrEmpty(file))
                return;
            string ext = Path.GetExtension(file).ToLowerInvariant();
            string type = ImageExtensions.Contains(ext) ? "image" : MusicExtensions.Contains(ext) ? "music" : "video";
            if (!items.Any(m => m.Type == type && m.Name == file))
                items.Add(new MediaItem(type, file));
        }
    }
}
