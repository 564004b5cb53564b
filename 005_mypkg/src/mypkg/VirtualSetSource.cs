/*
 * Packs virtual studio sets. Package(List) sorts the listed relative paths into main.xml, .agp,
 * .uproject and cap-folder roles. It then adds those files, plus every path FileUtil.GetAllPaths
 * returns, as parts under a folder named by HeadInfo.no, passes the collection and roles to
 * AbstractSet.CreatePackInfo, and compresses it with ZipUtil. SaveOriginFile unzips Content into
 * streams keyed by part name, and ReadThumbnal returns the first of them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using Tools;

namespace mypkg
{
    /// <summary>
    /// 虚拟演播室素材来源策略
    /// </summary>
    class VirtualSetSource : IMaterialSource
    {
        MYPKGFile myTitleFile = null;

        public VirtualSetSource(MYPKGFile myTitleFile)
        {
            this.myTitleFile = myTitleFile;
        }

        /// <summary>
        /// Returns an empty string rather than the null that the other sources return.
        /// </summary>
        public string FilterMainFile(List<string> urlList) => "";


        public Stream Package(string path)
        {
            if (string.IsNullOrEmpty(path)) throw new ArgumentNullException("path为nul或空");

            // The source stream is copied into memory and closed, so the result does not depend on
            // it staying open; the copy is rewound to zero.
            MemoryStream memory = new MemoryStream();
            using (Stream stream = StreamUtil.ReadFromUri(path))
            {
                stream.CopyTo(memory);
                memory.Position = 0;
            }
            return memory;
        }

        public Stream Package(List<string> uriList)
        {
            Dictionary<Uri, Stream> dict = new Dictionary<Uri, Stream>();

            string mainXml = null;
            string ageoPlus = null;
            string ueProj = null;
            string capFolder = null;

            foreach (string uri in uriList ?? new List<string>())
            {
                // Paths containing a drive marker such as C:\ are skipped in both passes, so only
                // relative paths are packed.
                if (!uri.Contains(":\\"))//排除绝对路径
                {
                    // Matching ignores case, and a later path of the same role replaces an earlier
                    // one. A relative path matching none of the four suffixes throws.
                    if (uri.ToLower().EndsWith("main.xml"))
                        mainXml = uri.Replace("\\", "/");
                    else if (uri.ToLower().EndsWith(".agp"))
                        ageoPlus = uri.Replace("\\", "/");
                    else if (uri.ToLower().EndsWith(".uproject"))
                        ueProj = uri.Replace("\\", "/");
                    else if (uri.ToLower().EndsWith("/cap/") || uri.ToLower().EndsWith("/cap"))
                        capFolder = uri.Replace("\\", "/");
                    else
                        throw new Exception("未知类型文件");
                    try
                    {
                        // The first "/" is replaced with "/" + no + "/", so scene/main.xml with no
                        // P01 becomes scene/P01/main.xml before CreatePartUri turns it into a part
                        // name. Any failure here is skipped, such as opening a cap folder as a
                        // file, a missing file or a repeated part name.
                        dict.Add(ZipUtil.CreatePartUri(new Uri(RegexUtil.ReplaceFirst(uri.Replace("\\", "/"), "/", "/" + this.myTitleFile.HeadInfo.no + "/"), UriKind.Relative)), new FileStream(uri, FileMode.Open, FileAccess.Read));
                    }
                    catch
                    {
                        continue;
                    }
                }
                else
                    continue;
            }

            // The second pass adds the paths GetAllPaths returns for the same list. Paths already
            // added in the first pass fail dict.Add and are skipped by the catch.
            var trueUriList = FileUtil.GetAllPaths(uriList);
            foreach (string uri in trueUriList ?? new List<string>())
            {
                if (!uri.Contains(":\\"))//排除绝对路径
                {
                    try
                    {
                        dict.Add(ZipUtil.CreatePartUri(new Uri(RegexUtil.ReplaceFirst(uri.Replace("\\", "/"), "/", "/" + this.myTitleFile.HeadInfo.no + "/"), UriKind.Relative)), new FileStream(uri, FileMode.Open, FileAccess.Read));
                    }
                    catch
                    {
                        continue;
                    }
                }
                else
                    continue;
            }

            // CreatePackInfo receives dict and the four role paths before the archive is built;
            // each role path is still null if no such path was listed.
            AbstractSet.CreatePackInfo(dict, mainXml, ageoPlus, ueProj, capFolder);

            var compressedStream = new MemoryStream();

            using (var packeage = ZipUtil.CompressZip(dict))
                packeage.CopyTo(compressedStream);

            // Sources are disposed only after compression has read them; disposal errors are
            // ignored.
            foreach (var pair in dict)
            {
                try
                {
                    pair.Value.Dispose();
                }
                catch
                {
                }
            }

            compressedStream.Position = 0;

            return compressedStream;
        }

        public byte[] ReadThumbnal()
        {
            // Returns the bytes of the first unzipped entry in enumeration order. UnZip yields
            // MemoryStreams, so the cast succeeds; an archive with no parts makes First throw.
            return (SaveOriginFile().First().Value as MemoryStream)?.ToArray() ?? new byte[0];
        }

        public Dictionary<string, Stream> SaveOriginFile()
        {
            Dictionary<string, Stream> files = new Dictionary<string, Stream>();

            foreach (var pair in ZipUtil.UnZip(myTitleFile.Content))
            {
                files.Add(pair.Key.ToString(), pair.Value);
            }

            return files;
        }
    }
}
