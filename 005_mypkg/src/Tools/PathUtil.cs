/*
 * Helpers for path strings: comparing them, expanding or shrinking environment variables,
 * splitting into segments, creating temp folders, trimming invalid characters and building a
 * relative path. GetSubPath is the shared step: it splits on both slash kinds and drops empty
 * pieces, so comparisons and rejoins ignore doubled, leading and trailing separators.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;

namespace Tools
{
    public static class PathUtil
    {
        public static string ApplicationBasePath {
            get {
                return AppDomain.CurrentDomain.BaseDirectory;
            }
        }

        /// <summary>
        /// Compares the segment lists after expanding variables, ordinally and case-sensitively.
        /// For example, "C:\a\b" and "C:/a//b/" are equal, but "C:\A" and "C:\a" are not.
        /// </summary>
        public static bool EqPath(string p1, string p2)
        {
            p1.CheckSelfNullOrEmptyThrow();
            p2.CheckSelfNullOrEmptyThrow();
            p1 = Environment.ExpandEnvironmentVariables(p1);
            p2 = Environment.ExpandEnvironmentVariables(p2);
            string[] subPath1 = PathUtil.GetSubPath(p1);
            string[] subPath2 = PathUtil.GetSubPath(p2);
            if (subPath1.Length != subPath2.Length)
            {
                return false;
            }
            for (int i = 0; i < subPath1.Length; i++)
            {
                if (subPath1[i] != subPath2[i])
                {
                    return false;
                }
            }
            return true;
        }

        public static string ExpandEnvVar(string path)
        {
            path.CheckSelfNullOrEmptyThrow();
            return Environment.ExpandEnvironmentVariables(path);
        }

        /// <summary>
        /// Replaces a leading environment variable value with %NAME%. For example, if a variable
        /// DATA_DIR holds C:\Data, then C:\Data\docs becomes %DATA_DIR%\docs.
        /// </summary>
        public static string ShirnkEnvVar(string path)
        {
            path.CheckSelfNullOrEmptyThrow();
            // The dictionary's enumeration order is not sorted, so when several values prefix the
            // path, which one wins depends on that order.
            System.Collections.IDictionary vars= Environment.GetEnvironmentVariables();
            foreach (object item in vars.Keys)
            {
                object obj = vars[item];
                string value = obj != null ? obj.ToString() : null;

                // The value must start the path and contain a backslash after its first character,
                // so single-word values such as a bare number are never substituted.
                if (value!=null && path.IndexOf(value)==0 && value.IndexOf("\\")>0)
                {
                    // Replace changes every occurrence of the value, not only the leading one, and
                    // the loop stops after the first match.
                    path = path.Replace(value, "%" + (item != null ? item.ToString() : null) + "%");
                    break;
                }
            }
            return path;
        }

        public static string[] GetSubPath(string path)
        {
            // RemoveEmptyEntries turns "/a//b/" into ["a","b"].
            return path.Split(new char[]
			{
				'\\',
				'/'
			}, StringSplitOptions.RemoveEmptyEntries);
        }

        /// <summary>
        /// Returns "" when the path has no segments, such as for "" or "\\".
        /// </summary>
        public static string GetLastSubPath(string path)
        {
            string[] subpath = PathUtil.GetSubPath(path);
            if (subpath.Length != 0)
            {
                return subpath[subpath.Length - 1];
            }
            return "";
        }

        /// <summary>
        /// The leading slash is lost as well, so "/a/b" becomes "a/b" and "C:\a\b\" becomes
        /// "C:/a/b".
        /// </summary>
        public static string ConverterPathSplit(string path)
        {
            string[] subPath = PathUtil.GetSubPath(path);
            return string.Join("/", subPath);
        }

        public static string GetOrCreateTempFolder()
        {
            // A GUID without dashes gives a 32-character name, so each call makes a new folder.
            string path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString().Replace("-",""));
            FileUtil.CreateFolderIfNotExist(path);
            return path;
        }

        /// <summary>
        /// Unlike the overload above, the same folderName gives the same folder on every call.
        /// </summary>
        public static string GetOrCreateTempFolder(string folderName)
        {
            string path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), folderName);
            FileUtil.CreateFolderIfNotExist(path);
            return path;
        }

        public static string EditInvalidFileName(string inputPath)
        {
            char[] invalidChars = Path.GetInvalidFileNameChars();
            try
            {
                Uri url = new Uri(inputPath);
                // A string that parses as an absolute URI with a non-basic host, such as a DNS
                // name or an IP address, is returned unchanged; strings that fail to parse fall
                // through to trimming.
                if (url.HostNameType != UriHostNameType.Basic)
                {
                    return inputPath;
                }
            }
            catch
            {
            }
            // Only leading and trailing invalid characters are removed; ones in the middle stay.
            return inputPath.Trim(invalidChars);
        }

        /// <summary>
        /// Splits on backslash only and compares segments case-sensitively. For example,
        /// absolutePath "C:\a\b" and relativeTo "C:\a\c\d.txt" share the root up to "a", giving one
        /// "..\" for "b" and then "c\d.txt", so the result is "..\c\d.txt".
        /// </summary>
        public static string RelativePath(string absolutePath, string relativeTo)
        {
            string[] absoluteDirectories = absolutePath.Split('\\');
            string[] relativeDirectories = relativeTo.Split('\\');

            //Get the shortest of the two paths
            int length = absoluteDirectories.Length < relativeDirectories.Length ? absoluteDirectories.Length : relativeDirectories.Length;

            //Use to determine where in the loop we exited
            int lastCommonRoot = -1;
            int index;

            //Find common root
            for (index = 0; index < length; index++)
                if (absoluteDirectories[index] == relativeDirectories[index])
                    lastCommonRoot = index;
                else
                    break;

            //If we didn't find a common prefix then throw
            if (lastCommonRoot == -1)
                throw new ArgumentException("Paths do not have a common base");

            //Build up the relative path
            StringBuilder relativePath = new StringBuilder();

            //Add on the ..
            for (index = lastCommonRoot + 1; index < absoluteDirectories.Length; index++)
                if (absoluteDirectories[index].Length > 0)
                    relativePath.Append("..\\");

            //Add on the folders
            for (index = lastCommonRoot + 1; index < relativeDirectories.Length - 1; index++)
                relativePath.Append(relativeDirectories[index] + "\\");
            // The last segment is added without a trailing backslash.
            relativePath.Append(relativeDirectories[relativeDirectories.Length - 1]);

            return relativePath.ToString();
        }
    }
}
