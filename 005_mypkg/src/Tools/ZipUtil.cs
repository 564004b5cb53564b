/*
 * Packs files and streams into ZIP archives through System.IO.Packaging and reads them back; every
 * entry is addressed by a part URI that begins with "/". Writing starts from file paths or from a
 * Uri-to-stream dictionary, gets names from CreatePartUri, and writes through Package.CreatePart.
 * Reading opens a package, copies each wanted part into its own MemoryStream rewound to zero, then
 * closes the package, so the returned streams outlive it and belong to the caller. Part names read
 * back go through Uri.UnescapeDataString, so lookups compare against unescaped names such as
 * "/thumbnail.png".
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Packaging;
using System.Linq;

namespace Tools
{
    /// <summary>
    /// 包内路径是以/开始的相对路径
    /// </summary>
    public class ZipUtil
    {
        /// <summary>
        /// 创建zip内路径
        /// </summary>
        /// <param name="fullPath">完整路径</param>
        /// <param name="folder">要隐藏的路径</param>
        /// <returns>返回zip的包内路径</returns>
        public static Uri CreatePartUri(string fullPath, string folder = "")
        {
            fullPath = PathUtil.ConverterPathSplit(fullPath);
            folder = PathUtil.ConverterPathSplit(folder);

            // The folder text is removed with Replace, which drops every occurrence, not only a
            // leading one. For example, once converted, a full path D:/work/a/b.png with folder
            // D:/work leaves /a/b.png as the part name. An empty folder keeps the whole converted
            // path.
            return CreatePartUri(new Uri(string.IsNullOrEmpty(folder) ? fullPath : fullPath.Replace(folder, ""), UriKind.Relative));
        }

        /// <summary>
        /// 创建zip内路径
        /// </summary>
        /// <param name="uri"></param>
        /// <returns></returns>
        public static Uri CreatePartUri(Uri uri)
        {
            // PackUriHelper.CreatePartUri turns a relative URI into a valid part name and
            // percent-escapes characters that part names do not allow; readers undo this with
            // Uri.UnescapeDataString.
            return PackUriHelper.CreatePartUri(uri);
        }

        /// <summary>
        /// 遍历文件夹或文件列表
        /// </summary>
        /// <param name="fileOrDirectory"></param>
        /// <param name="rootFolder">相对地址前缀</param>
        private static Dictionary<Uri, string> createMapping(List<string> fileOrDirectory, string rootFolder)
        {
            // Maps each part name to the file path it is read from. Add throws when a second path
            // yields the same part name.
            Dictionary<Uri, string> mapping = new Dictionary<Uri, string> { };

            Action<string> action = (path) => {
                Uri uri = CreatePartUri(path, rootFolder);
                mapping.Add(uri, path);
            };


            //把文件夹中的文件也添加到映射列表
            foreach (var i in FileUtil.GetPaths(fileOrDirectory))
            {
                //不是文件夹不创建条目
                if (FileUtil.IsFolder(i) != null && !(bool)FileUtil.IsFolder(i))
                {
                    // Only paths that FileUtil.IsFolder reports as false get an entry; a null
                    // result is skipped just like true.
                    action(i);
                }
            }

            return mapping;
        }

        /// <summary>
        /// 压缩
        /// </summary>
        /// <param name="zipFullPath"></param>
        /// <param name="fileOrDirecotryList"></param>
        public static void CompressZip(string zipFullPath, List<string> fileOrDirecotryList, string folder)
        {

            // Part names come from the paths with folder removed; a path that does not contain
            // folder keeps its full text as the name.
            Dictionary<Uri, string> mapping = createMapping(fileOrDirecotryList, folder);

            // FileMode.Create replaces any existing file at zipFullPath, so the archive holds only
            // this call's entries.
            using (var destinationArchive = Package.Open(zipFullPath, FileMode.Create))
            {
                foreach (var part in mapping.Keys)
                {
                    // Each part is created with an empty content type.
                    var zipPackagePart = destinationArchive.CreatePart(part, "");

                    //不是文件夹才压入
                    var path = mapping[part];
                    // Repeats the file test from createMapping before reading, so an entry whose
                    // path does not test as a file is left empty.
                    if (FileUtil.IsFolder(path) != null && !(bool)FileUtil.IsFolder(path))
                    {
                        using (var fileStream = new FileStream(path, FileMode.Open, FileAccess.Read))
                        {
                            // Copies the whole file into the part stream; the FileStream is closed
                            // after each entry.
                            fileStream.CopyTo(zipPackagePart.GetStream());
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 压缩（文件流，文件UriS）
        /// </summary>
        /// <param name="mapping"></param>
        /// <returns></returns>
        public static Stream CompressZip(Dictionary<Uri, Stream> mapping)
        {
            // The archive is built in memory. The package is disposed before the stream is
            // returned, so all part data has been written to it by then.
            Stream destinationArchiveStream = new MemoryStream();

            using (var destinationArchive = Package.Open(destinationArchiveStream, FileMode.Create))
            {
                foreach (var part in mapping.Keys)
                {
                    var zipPackagePart = destinationArchive.CreatePart(part, "");
                    // Each source stream is read from its current position to its end. It is
                    // neither rewound nor disposed here, so callers position the streams
                    // beforehand and dispose them afterward.
                    mapping[part].CopyTo(zipPackagePart.GetStream());
                }
            }
            // Rewinds so the caller reads the archive from its first byte.
            destinationArchiveStream.Position = 0;
            return destinationArchiveStream;
        }
        
        /// <summary>
        /// 压缩
        /// </summary>
        /// <param name="zipFullPath"></param>
        /// <param name="files"></param>
        public static void CompressZip(string zipFullPath, List<string> files)
        {
            // Overwrites any existing archive at zipFullPath.
            using (var destinationArchive = Package.Open(zipFullPath, FileMode.Create))
            {
                foreach (string file in files)
                {
                    // Only the file name is kept, so every file lands at the archive root. Two
                    // files with the same name map to one part name, which CreatePart rejects.
                    var _uri = new Uri("/" + Path.GetFileName(file), UriKind.Relative);
                    _uri = PackUriHelper.CreatePartUri(_uri);
                    // Undoes the percent-escaping that CreatePartUri added before the part is
                    // created.
                    _uri = new Uri(Uri.UnescapeDataString(_uri.ToString()), UriKind.Relative);

                    // Uses normal compression; the part stream and the file stream are both closed
                    // for each file.
                    using (var destStream = destinationArchive.CreatePart(_uri, "", CompressionOption.Normal).GetStream())
                    {
                        using (var fileStream = new FileStream(file, FileMode.Open, FileAccess.Read))
                        {
                            //拷贝文件数据
                            fileStream.CopyTo(destStream);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 从一个文件流解压出多个文件流
        /// </summary>
        /// <param name="inStream"></param>
        /// <returns></returns>
        public static Dictionary<Uri, Stream> UnZip(Stream inStream)
        {

            Dictionary<Uri, Stream> mapping = new Dictionary<Uri, Stream> { };

            // Opened read-only. inStream must hold a readable zip package and stays owned by the
            // caller.
            using (Package package = Package.Open(inStream, FileMode.Open, FileAccess.Read))
            {
                foreach (PackagePart packagePart in package.GetParts())
                {
                    Uri uri = packagePart.Uri;
                    // Keys hold the unescaped part name, e.g. "/thumbnail.png".
                    uri = new Uri(Uri.UnescapeDataString(uri.ToString()), UriKind.Relative);
                    Stream source = packagePart.GetStream();

                    // Copying into a fresh MemoryStream keeps the data readable after the package
                    // closes at the end of the using block.
                    MemoryStream memoryStream = new MemoryStream();

                    source.CopyTo(memoryStream);

                    // Rewound so each returned stream reads from its start; the caller disposes
                    // them.
                    memoryStream.Position = 0;

                    mapping.Add(uri, memoryStream);
                }
            }
            return mapping;
        }

        /// <summary>
        /// 从一个zip文件解压出多个文件流
        /// </summary>
        /// <param name="zipPath"></param>
        /// <returns></returns>
        public static Dictionary<Uri, Stream> UnZip(string zipPath)
        {
            // The file is closed when this returns, but the dictionary holds in-memory copies, so
            // those streams stay usable.
            using (FileStream inStream = new FileStream(zipPath, FileMode.Open, FileAccess.Read))
                return UnZip(inStream);
        }

        /// <summary>
        /// 解压zip到路径中
        /// </summary>
        /// <param name="zipPath"></param>
        /// <param name="targetFolder"></param>
        public static void UnZip(string zipPath, string targetFolder)
        {
            Dictionary<Uri, Stream> mapping = UnZip(zipPath);

            FileUtil.CreateFolderIfNotExist(targetFolder);

            // baseFolder is the absolute target with a trailing separator, e.g. C:\out\, so an
            // entry resolving to C:\outer\x is not counted as inside C:\out.
            string baseFolder = Path.GetFullPath(string.IsNullOrEmpty(targetFolder) ? "." : targetFolder);
            if (!baseFolder.EndsWith(Path.DirectorySeparatorChar.ToString()))
                baseFolder += Path.DirectorySeparatorChar;

            foreach (var uri in mapping.Keys)
            {
                // Each in-memory stream is disposed once it has been written out.
                using (var stream = mapping[uri])
                {
                    // Drops the leading "/" of the part name, e.g. "/a/b.png" becomes "a/b.png",
                    // so Path.Combine treats it as relative to targetFolder.
                    string relative = RegexUtil.ReplaceFirst(uri.ToString().Replace("\\", "/"), "/", "");
                    string path = Path.GetFullPath(Path.Combine(targetFolder, relative));
                    // An entry whose resolved path falls outside baseFolder (compared
                    // case-insensitively) stops extraction with InvalidDataException; files
                    // written before it remain on disk.
                    if (!path.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase))
                        throw new InvalidDataException("包内路径超出目标文件夹: " + uri);

                    // Creates intermediate folders for nested part names; FileMode.Create
                    // overwrites existing files.
                    FileUtil.CreateFolderIfNotExist(Path.GetDirectoryName(path));
                    using (FileStream outStream = new FileStream(path, FileMode.Create, FileAccess.Write))
                    {
                        stream.CopyTo(outStream);
                    }
                }
            }

        }

        /// <summary>
        /// 根据包内路径获取文件流，可获取文件夹流
        /// </summary>
        public static Stream ReadFromZip(Stream zipStream, Func<string, bool> func)
        {
            using (Package package = Package.Open(zipStream, FileMode.Open, FileAccess.Read))
            {
                foreach (PackagePart packagePart in package.GetParts())
                {
                    // Unescaped, so the predicate sees names such as "/thumbnail.png".
                    string partUri = Uri.UnescapeDataString(packagePart.Uri.ToString());
                    // Returns the first part, in package order, that the predicate accepts; later
                    // matches are ignored, and null means nothing matched.
                    if (func(partUri))
                    {
                        Stream source = packagePart.GetStream();
                        MemoryStream memory = new MemoryStream();
                        source.CopyTo(memory);
                        memory.Position = 0;
                        return memory;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// 根据包内路径获取文件字典
        /// </summary>
        /// <param name="zipStream"></param>
        /// <param name="partUris"></param>
        /// <returns></returns>
        public static Dictionary<string, Stream> ReadFromZip(Stream zipStream, params string[] partUris)
        {
            Dictionary<string, Stream> mapping = new Dictionary<string, Stream>();
            // Names are matched exactly and case-sensitively, including the leading "/". A
            // requested name that is absent simply has no key in the result.
            List<string> matches = new List<string>(partUris);
            using (Package package = Package.Open(zipStream, FileMode.Open, FileAccess.Read))
            {
                foreach (PackagePart packagePart in package.GetParts())
                {
                    string packageName = Uri.UnescapeDataString(packagePart.Uri.ToString());
                    if (matches.Contains(packageName))
                    {
                        Stream source = packagePart.GetStream();
                        MemoryStream memory = new MemoryStream();
                        source.CopyTo(memory);
                        memory.Position = 0;
                        mapping.Add(packageName, memory);
                    }
                }
            }

            return mapping;
        }

        public static Stream ReadFromZip(Stream zipStream, string partUri)
        {
            // Returns the stream for partUri, or null when the package has no such part.
            Dictionary<string, Stream> dict = ReadFromZip(zipStream, new string[] { partUri });

            if (dict.ContainsKey(partUri))
                return dict[partUri];
            else
                return null;
        }

        public static Stream ReadFromZip(string zipPath, string partUri)
        {
            // FileUtil.IsFileNotExistThorw checks zipPath before the file is opened.
            FileUtil.IsFileNotExistThorw(zipPath);

            // The returned stream is a memory copy, so closing the file here leaves it usable.
            using (FileStream zipStream = new FileStream(zipPath, FileMode.Open, FileAccess.Read))
                return ReadFromZip(zipStream, partUri);
        }

        public static Dictionary<string, Stream> ReadFromZip(string zipPath, params string[] partUris)
        {
            FileUtil.IsFileNotExistThorw(zipPath);

            using (FileStream zipStream = new FileStream(zipPath, FileMode.Open, FileAccess.Read))
                return ReadFromZip(zipStream, partUris);
        }

    }
}
