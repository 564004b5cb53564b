using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Packaging;
using System.Linq;
using Xunit;

// VirtualSet packs paths relative to the current folder, which the tests change.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace mypkg.Tests
{
    /// <summary>
    /// Test data made by the tests, and packing a package and opening it again.
    /// </summary>
    static class TestData
    {
        public static string NewFolder()
        {
            return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "mypkgtest", Guid.NewGuid().ToString("N"))).FullName;
        }

        public static byte[] Bytes(string seed)
        {
            return System.Text.Encoding.UTF8.GetBytes("data of " + seed + " " + Guid.NewGuid());
        }

        public static string WriteFile(string folder, string name, byte[] bytes)
        {
            var path = Path.Combine(folder, name);
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            File.WriteAllBytes(path, bytes);
            return path;
        }

        /// <summary>A .gtzip as the editor writes it: an OPC zip with /document.xml, /resources.xml and /thumbnail.png.</summary>
        public static string WriteGtzip(string folder, byte[] thumbnail)
        {
            var path = Path.Combine(folder, "title.gtzip");
            using (var package = Package.Open(path, FileMode.Create))
            {
                foreach (var part in new[] { ("/document.xml", Bytes("<Composition />")), ("/resources.xml", Bytes("<resources />")), ("/thumbnail.png", thumbnail) })
                    using (var s = package.CreatePart(new Uri(part.Item1, UriKind.Relative), "").GetStream())
                        s.Write(part.Item2, 0, part.Item2.Length);
            }
            return path;
        }

        public static string Pack(PKGSourceType type, string ext, Action<MYPKGFile> setContent, string no = "T001")
        {
            var path = Path.Combine(NewFolder(), no + ".pkg");
            using (var pkg = MYPKGFile.Open(path, FileMode.Create, FileAccess.Write))
            {
                pkg.HeadInfo = new HeadInfo { no = no, ext = ext, type = type, name = "Title " + no, author = "tester" };
                setContent(pkg);
                pkg.Save();
            }
            return path;
        }

        public static Dictionary<string, byte[]> Origin(MYPKGFile pkg)
        {
            return pkg.GetOriginTitle(false).ToDictionary(kv => kv.Key, kv => ((MemoryStream)kv.Value).ToArray());
        }

        /// <summary>Opens the package again and checks what every kind keeps: type, head info and the original files.</summary>
        public static MYPKGFile Reopen(string path, PKGSourceType type, string ext)
        {
            Assert.Equal(type, MYPKGFile.GetType(path));
            var head = MYPKGFile.GetHeadInfo(path, null);
            Assert.Equal(("T001", ext, type, "Title T001", "tester"), (head.no, head.ext, head.type, head.name, head.author));
            var pkg = MYPKGFile.Open(path, FileMode.Open, FileAccess.Read);
            Assert.Equal("Title T001", pkg.HeadInfo.name);
            return pkg;
        }
    }
}
