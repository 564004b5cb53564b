/*
 * Handles XAML subtitle material held as a single XML document. Package reads one path into a
 * stream, ReadThumbnal decodes the base64 text of the root's Thumbnal element, and SaveOriginFile
 * exposes Content under the name main.xaml.
 */
using System;
using System.Xml.Linq;
using System.Linq;
using System.Collections.Generic;
using System.IO;
using Tools;

namespace mypkg
{
    /// <summary>
    /// XAML字幕素材来源策略
    /// </summary>
    class XamlTitleSource : IMaterialSource
    {
        /// <summary>
        /// 关联的mypkg
        /// </summary>
        MYPKGFile myTitleFile = null;

        public XamlTitleSource(MYPKGFile myTitleFile)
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
            // Exactly one path is accepted; any other count throws before reading.
            if (uriList.Count > 1 || uriList.Count < 1)
                throw new Exception("XAML字幕只能提交一个文件");
            return Package(uriList[0]);
        }

        /// <summary>
        /// 无用
        /// </summary>
        /// <returns></returns>
        public string FilterMainFile(List<string> urlList)
        {
            return null;
        }

        public byte[] ReadThumbnal()
        {
            //解析xaml的根，取出缩略图编码
            string png = XDocument.Load(new StreamReader(myTitleFile.Content))
                        .Root
                        .Element(XName.Get("Thumbnal"))
                        ?.Value;

            // Content is parsed from its current position. A missing Thumbnal element yields an
            // empty array, while text that is not base64 makes FromBase64String throw.
            return Convert.FromBase64String(png ?? "");
        }

        public Dictionary<string, Stream> SaveOriginFile()
        {
            // Hands out the stream the Content property yields, without copying it, unlike the
            // sources that copy into a MemoryStream.
            return new Dictionary<string, Stream> { { "main.xaml", myTitleFile.Content } };
        }
    }
}
