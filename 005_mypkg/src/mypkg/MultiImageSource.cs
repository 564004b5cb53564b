/*
 * Handles multi-image material stored as a zip. Package reads every listed file into memory and
 * compresses the set with ZipUtil. SaveOriginFile unzips Content back into streams keyed by part
 * name, and ReadThumbnal picks the image whose file-name number equals half the entry count.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Tools;

namespace mypkg
{
    class MultiImageSource : IMaterialSource
    {
        MYPKGFile myTitleFile = null;

        public MultiImageSource(MYPKGFile myTitleFile)
        {
            this.myTitleFile = myTitleFile;
        }

        public string FilterMainFile(List<string> urlList)
        {
            return null;
        }

        public Stream Package(string path)
        {
            if (string.IsNullOrEmpty(path)) throw new ArgumentNullException("path为nul或空");
            return StreamUtil.ReadFromUri(path);
        }

        public Stream Package(List<string> uriList)
        {
            var dict = new Dictionary<Uri, Stream>();

            // A null list gives an empty archive. Each part name comes from
            // PathUtil.GetLastSubPath, and two paths that give the same name make dict.Add throw.
            foreach (var path in uriList ?? new List<string>())
            {
                dict.Add(ZipUtil.CreatePartUri(new Uri("/" + PathUtil.GetLastSubPath(path), UriKind.Relative)), 
                    new MemoryStream(File.ReadAllBytes(path)));
            }

            var compressedStream = new MemoryStream();

            // The archive is copied into compressedStream and then disposed; the in-memory sources
            // are disposed afterward, and any disposal errors are ignored.
            using (var packeage = ZipUtil.CompressZip(dict)) packeage.CopyTo(compressedStream);

            compressedStream.Position = 0;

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

            return compressedStream;
        }

        public byte[] ReadThumbnal()
        {
            // With 5 entries, centerPage is 5/2 = 2, so an entry such as /2.png is chosen; if no
            // name yields that number, an empty array is returned. Content is unzipped again for
            // the loop.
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

        public Dictionary<string, Stream> SaveOriginFile()
        {
            Dictionary<string, Stream> files = new Dictionary<string, Stream>();

            foreach (var pair in ZipUtil.UnZip(myTitleFile.Content))
            {
                // Keys are the unescaped part names from UnZip, e.g. /2.png.
                files.Add(pair.Key.ToString(), pair.Value);
            }

            return files;
        }
    }
}
