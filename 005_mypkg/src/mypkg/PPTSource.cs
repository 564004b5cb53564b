/*
 * Builds and reads PPT material packages. Package collects the listed files, plus the files of
 * name-formatted folders, into a zip whose parts sit under a folder named by HeadInfo.no.
 * SaveOriginFile unzips Content back to streams keyed by part name, and ReadThumbnal picks the
 * middle-numbered page. The dictionary passed to ZipUtil.CompressZip holds open FileStreams until
 * compression ends; they are disposed after that.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using Tools;

namespace mypkg
{
    /// <summary>
    /// PPT素材来源策略
    /// </summary>
    class PPTSource : IMaterialSource
    {
        MYPKGFile myTitleFile = null;

        public PPTSource(MYPKGFile myTitleFile)
        {
            this.myTitleFile = myTitleFile;
        }

        public Stream Package(string path)
        {
            if (string.IsNullOrEmpty(path)) throw new ArgumentNullException("path为nul或空");

            return StreamUtil.ReadFromUri(path);
        }

        public Stream Package(List<string> uriList)
        {

            var dict = new Dictionary<Uri, Stream>();

            // A null list yields an archive with no parts.
            foreach (var path in uriList ?? new List<string>())
            {
                //此文件夹是格式化命名的
                if (FileUtil.IsFolder(path) == true)
                {
                    // Only folders that FileUtil.IsNameFormat accepts for png, jpg and mp4 names
                    // are packed; any other folder raises FormatException and stops packing.
                    if (FileUtil.IsNameFormat(path, "png", "jpg", "mp4"))
                    {
                        // Directory.GetFiles lists only the folder's top level, so files in
                        // subfolders are not packed.
                        foreach (var subPath in Directory.GetFiles(path))
                        {
                            string first = RegexUtil.ReplaceFirst(subPath.Replace("\\", "/"), "/", "");
                            // The first "/" is removed and the remainder is placed under "/" + no
                            // + "/". For example, /deck/1.png with no P01 becomes /P01/deck/1.png.
                            // A second file that gives the same name makes dict.Add throw.
                            dict.Add(ZipUtil.CreatePartUri(new Uri("/" + this.myTitleFile.HeadInfo.no + "/" + first, UriKind.Relative)), new FileStream(subPath, FileMode.Open, FileAccess.Read));
                        }
                    }
                    else
                    {
                        throw new FormatException("此文件夹不是格式化命名的");
                    }
                }
                else//文件路径
                {
                    // A path that FileUtil.IsFolder does not report as true, including a null
                    // result, is opened as a file.
                    string first = RegexUtil.ReplaceFirst(path.Replace("\\", "/"), "/", "");
                    dict.Add(ZipUtil.CreatePartUri(new Uri("/" + this.myTitleFile.HeadInfo.no + "/" + first, UriKind.Relative)), new FileStream(path, FileMode.Open, FileAccess.Read));
                }
            }

            var compressedStream = new MemoryStream();

            using (var packeage = ZipUtil.CompressZip(dict)) packeage.CopyTo(compressedStream);

            // Disposal errors are swallowed so that every remaining stream still gets disposed.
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
            // centerPage is half the entry count, rounded down: 6 pages give 3, matching a part
            // such as /P01/deck/3.png whose file name yields 3 through TryGetDigit. If nothing
            // matches, an empty array is returned.
            int centerPage = SaveOriginFile().Count / 2;

            foreach (var item in SaveOriginFile())
            {
                //获取文件名中的数字
                if (RegexUtil.TryGetDigit(Path.GetFileNameWithoutExtension(item.Key), out int pageIndex) && pageIndex == centerPage)
                {
                    var memoryStream = item.Value as MemoryStream;
                    return memoryStream.ToArray();
                }
            }

            return new byte[0];
        }

        /// <summary>
        /// 这个方法过滤详细描述图片和缩略图的路径，为null则不采集
        /// </summary>
        /// <param name="urlList"></param>
        /// <returns></returns>
        public string FilterMainFile(List<string> urlList)
        {
            return null;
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
