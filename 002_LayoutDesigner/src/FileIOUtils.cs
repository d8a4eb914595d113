using System.IO;

namespace LayoutDesigner {
    public static class FileIOUtils {
        /// <summary>
        /// Creates a new, empty folder with a random name under the temp folder and returns its
        /// path, or "" when it cannot be created.
        /// </summary>
        public static string MakeRandomTempDirectory() {
            try {
                string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
                Directory.CreateDirectory(dir);
                return dir;
            } catch {
                return "";
            }
        }
    }
}
