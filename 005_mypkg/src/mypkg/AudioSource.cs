/*
 * Supplies audio material behaviour. A single path is read into a stream with
 * StreamUtil.ReadFromUri, the original file is copied from Content into a MemoryStream named by
 * number plus extension, and no thumbnail is produced.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;

namespace mypkg
{
    /// <summary>
    /// 音频素材来源策略
    /// </summary>
    class AudioSource : IMaterialSource
    {
        MYPKGFile myTitleFile = null;

        public AudioSource(MYPKGFile myTitleFile)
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
            return Tools.StreamUtil.ReadFromUri(path);
        }

        public Stream Package(List<string> uriList)
        {
            // Only a list of exactly one path is accepted; zero or several paths throw before any
            // reading.
            if (uriList.Count > 1 || uriList.Count < 1)
                throw new Exception("音频只能提交一个文件");
            return Package(uriList[0]);
        }

        public byte[] ReadThumbnal()
        {
            return new byte[0];
        }

        public Dictionary<string, Stream> SaveOriginFile()
        {
            MemoryStream fileStream = new MemoryStream();

            myTitleFile.Content.CopyTo(fileStream);
            fileStream.Position = 0;

            // The key joins no and ext directly, e.g. no A1 with ext .mp3 gives A1.mp3; the copy
            // is rewound to position zero.
            return new Dictionary<string, Stream> { { myTitleFile.HeadInfo.no + myTitleFile.HeadInfo.ext, fileStream } };
        }
    }
}
