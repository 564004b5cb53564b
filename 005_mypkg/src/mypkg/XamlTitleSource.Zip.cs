/*
 * Handles dynamic-caption packages whose content is a zip archive of XAML files. Reads go through
 * saveZipFile, which copies the wrapped package's Content into a fresh rewound memory stream, and
 * then through the XAMLFiles helper. SaveOriginFile unzips the archive and returns each file as a
 * memory stream keyed by its URI. ReadThumbnal pulls out the entry ending in .xaml.jpg. Package
 * works in the other direction: it gathers files from a list of URIs, re-zips them, and returns
 * the archive in memory. FilterMainFile picks the single .xaml file from a multi-file selection.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Linq;
using Tools;
using ZipUtil = Tools.ZipUtil;

namespace mypkg
{
    class XamlTitleSource : IMaterialSource
    {
        MYPKGFile myTitleFile;

        public XamlTitleSource(MYPKGFile myTitleFile)
        {
            this.myTitleFile = myTitleFile;
        }

        public Stream Package(string path)
        {
            return Package(new List<string>() { path });
        }

        public byte[] ReadThumbnal()
        {
            var saveStream = saveZipFile();
            XAMLFiles.CreateUnCompressPackage(ZipUtil.UnZip(saveStream));
            // Looks for an archive entry whose path ends in .xaml.jpg. A null result means the
            // package has no thumbnail.
            using (Stream stream = ZipUtil.ReadFromZip(saveStream, path => path.EndsWith(".xaml.jpg")))
            {
                if (stream == null)
                {
                    throw new FileNotFoundException("找不到缩略图");
                }
                else
                {
                    byte[] data = (stream as MemoryStream).ToArray();
                    stream.Close();
                    return data;
                }
            }
        }

        public Dictionary<string, Stream> SaveOriginFile()
        { 
            XAMLFiles files = XAMLFiles.CreateUnCompressPackage(ZipUtil.UnZip(saveZipFile()));
            files.ReplaceSource();

            MemoryStream msMain = new MemoryStream();
            files.MainFile.Stream.CopyTo(msMain);
            msMain.Position = 0;
            // Each file is copied out before Dispose closes its stream.
            Dictionary<string, Stream> dict = new Dictionary<string, Stream>();

            foreach (var file in files.AllXAMLFile)
            {
                // Each copy is rewound so callers read it from the start, and it stays usable
                // after files.Dispose.
                MemoryStream ms = new MemoryStream();
                file.Stream.CopyTo(ms);
                ms.Position = 0;
                dict.Add(file.Uri, ms);
            }
            files.Dispose();
            return dict;
        }

        public Stream Package(List<string> uriList)
        {
            XAMLFiles files = XAMLFiles.CreateCompressPackage(uriList);
            files.ReplaceSource();

            var uSDict = new Dictionary<Uri, Stream>();
            // Each file is keyed by a part URI built from "/" plus the sub-path that
            // PathUtil.GetLastSubPath returns for it.
            files.AllXAMLFile.ForEach(f => uSDict.Add(ZipUtil.CreatePartUri(new Uri("/" + PathUtil.GetLastSubPath(f.Uri), UriKind.Relative)), f.Stream));

            MemoryStream msMain = new MemoryStream();
            using (Stream stream = ZipUtil.CompressZip(uSDict))
            {
                stream.CopyTo(msMain);
            }
            // The archive is rewound so the caller can read it from its first byte. files is
            // disposed only after the zip has been copied out, because uSDict holds its streams.
            msMain.Position = 0;
            files.Dispose();
            files = null;
            return msMain;
        }

        private Stream saveZipFile()
        {
            var ms = new MemoryStream();
            myTitleFile.Content.CopyTo(ms);
            ms.Position = 0;
            return ms;
        }

        public string FilterMainFile(List<string> uriList)
        {
            string mainURI;
            // With several URIs, exactly one must end in .xaml, ignoring case: [a.xaml, a.png]
            // gives a.xaml, while zero or two matches throw. A single URI is returned whatever its
            // extension, and an empty list throws from First.
            if (uriList.Count > 1)
            {
                var xamlURL = uriList.Where(u => u.ToLower().EndsWith(".xaml"));
                if (xamlURL.Count() == 0)
                {
                    throw new FileNotFoundException("没有找到.xaml字幕文件");
                }
                if (xamlURL.Count() > 1)
                {
                    throw new Exception("请明确.xaml字幕文件");
                }
                mainURI = xamlURL.First();
            }
            else
            {
                mainURI = uriList.First();
            }
            return mainURI;
        }
    }
}
