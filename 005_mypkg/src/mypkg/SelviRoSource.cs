/*
 * Handles GT subtitle material, stored as one file that is itself a zip. Package reads a single
 * path into a stream, and SaveOriginFile copies Content into a MemoryStream keyed by number plus
 * extension. ReadThumbnal opens that copy as a package and pulls out its thumbnail image.
 */
using System;
using System.IO;
using System.Linq;
using System.Collections.Generic;
using Tools;

namespace mypkg
{
    /// <summary>
    /// GT字幕素材来源策略
    /// </summary>
    class SelviRoSource : IMaterialSource
    {
        MYPKGFile myTitleFile = null;

        public SelviRoSource(MYPKGFile myTitleFile)
        {
            this.myTitleFile = myTitleFile;
        }

        public Stream Package(string path)
        {
            if (string.IsNullOrEmpty(path)) throw new ArgumentNullException("path为nul或空");

            return StreamUtil.ReadFromUri(path);
        }

        /// <summary>
        /// 无用
        /// </summary>
        /// <param name="uriList"></param>
        /// <returns></returns>
        public Stream Package(List<string> uriList)
        {
            // Any count other than one throws before indexing, so uriList[0] is always present
            // below.
            if (uriList.Count > 1 || uriList.Count < 1)
                throw new Exception("GT字幕只能提交一个文件");
            return Package(uriList[0]);
        }

        public byte[] ReadThumbnal()
        {
            try
            {
                // The copy must contain a /thumbnail.png part; without it m is null and the
                // ToArray call throws. Exceptions from opening or reading the package are rethrown
                // to the caller.
                using (Stream m = ZipUtil.ReadFromZip((SaveOriginFile().First().Value), "/thumbnail.png"))
                {
                    byte[] bits = (m as MemoryStream).ToArray();
                    m.Close();
                    return bits;
                }
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        /// <summary>
        /// 无用，这里可不重写
        /// </summary>
        /// <returns></returns>
        public string FilterMainFile(List<string> urlList)
        {
            return null;
        }

        public Dictionary<string, Stream> SaveOriginFile()
        {
            MemoryStream fileStream = new MemoryStream();

            myTitleFile.Content.CopyTo(fileStream);
            fileStream.Position = 0;

            // The single key joins no and ext, and the stream is rewound to zero for reading.
            return new Dictionary<string, Stream> { { myTitleFile.HeadInfo.no + myTitleFile.HeadInfo.ext, fileStream } };
        }
    }
}
