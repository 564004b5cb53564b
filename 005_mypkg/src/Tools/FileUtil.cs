using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace Tools
{
    public static class FileUtil
    {
        public static bool IsFileExist(string path)
        {
            return File.Exists(path);
        }

        public static void IsFileNotExistThorw(string path)
        {
            if (!File.Exists(path))
                throw new FileNotFoundException("file not found", path);
        }

        public static void CreateFolderIfNotExist(string folder)
        {
            if (!string.IsNullOrEmpty(folder) && !Directory.Exists(folder))
                Directory.CreateDirectory(folder);
        }

        /// <summary>
        /// true for a folder, false for a file, null when the path does not exist.
        /// </summary>
        public static bool? IsFolder(string path)
        {
            if (Directory.Exists(path)) return true;
            if (File.Exists(path)) return false;
            return null;
        }

        /// <summary>
        /// The paths given, each folder followed by every file and folder beneath it.
        /// </summary>
        public static IEnumerable<string> GetPaths(List<string> paths)
        {
            foreach (var path in paths ?? new List<string>())
            {
                yield return path;
                if (Directory.Exists(path))
                    foreach (var sub in Directory.GetFileSystemEntries(path, "*", SearchOption.AllDirectories))
                        yield return sub;
            }
        }

        /// <summary>
        /// Every file among the paths given and beneath the folders among them.
        /// </summary>
        public static IEnumerable<string> GetAllPaths(List<string> paths)
        {
            return GetPaths(paths).Where(p => IsFolder(p) == false);
        }

        public static void Delete(string path, bool recursive)
        {
            if (File.Exists(path))
                File.Delete(path);
            else if (Directory.Exists(path))
                Directory.Delete(path, recursive);
        }

        /// <summary>
        /// Whether the folder holds only pages named by number ("1.png", "2.jpg", ...) with one of the extensions.
        /// </summary>
        public static bool IsNameFormat(string folder, params string[] exts)
        {
            var files = Directory.GetFiles(folder);
            return files.Length > 0 && files.All(f =>
                exts.Any(e => string.Equals(Path.GetExtension(f).TrimStart('.'), e.TrimStart('.'), System.StringComparison.OrdinalIgnoreCase))
                && Path.GetFileNameWithoutExtension(f).All(char.IsDigit)
                && Path.GetFileNameWithoutExtension(f).Length > 0);
        }
    }
}
