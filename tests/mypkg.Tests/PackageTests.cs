/*
 * Round-trips MYPKGFile packages for each source kind. Every test writes source files to a fresh
 * temp folder, packs them with TestData.Pack under the number T001, and reopens the package with
 * TestData.Reopen. It then compares the bytes from GetOriginTitle and the Thumbnail with the files
 * it wrote. The origin keys show the layout for each kind: one raw file as T001 plus its
 * extension, a XAML title or an image list as rooted file names, and PPT pages or virtual-set
 * files under a /T001/ folder. One test reopens a package for reading and writing and saves new
 * content over it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Xml.Linq;
using Xunit;

namespace mypkg.Tests
{
    public class PackageTests
    {
        // Sources that keep one raw file: it comes back as <no><ext>; the thumbnail is the file,
        // the .gtzip's inner /thumbnail.png, or nothing.
        [Theory]
        [InlineData(PKGSourceType.GT, ".gtzip", "inner")]
        [InlineData(PKGSourceType.Image, ".gtzip", "inner")]
        [InlineData(PKGSourceType.Image, ".png", "file")]
        [InlineData(PKGSourceType.Mask, ".png", "file")]
        [InlineData(PKGSourceType.LUT, ".3dl", "file")]
        [InlineData(PKGSourceType.LUT, ".cube", "none")]
        [InlineData(PKGSourceType.Video, ".mp4", "none")]
        [InlineData(PKGSourceType.Audio, ".wav", "none")]
        [InlineData(PKGSourceType.AE, ".aep", "none")]
        public void RawFileSource_PackedAndOpened(PKGSourceType type, string ext, string thumbnail)
        {
            var folder = TestData.NewFolder();
            var inner = TestData.Bytes("thumbnail");
            // WriteGtzip stores inner as /thumbnail.png inside the .gtzip, which the "inner" cases
            // expect back as the thumbnail. Other extensions get plain bytes, so a "file" case
            // expects the whole file as its thumbnail.
            var file = ext == ".gtzip" ? TestData.WriteGtzip(folder, inner) : TestData.WriteFile(folder, "source" + ext, TestData.Bytes(ext));

            var path = TestData.Pack(type, ext, p => p.SetContentFromPath(file));

            using (var pkg = TestData.Reopen(path, type, ext))
            {
                var origin = TestData.Origin(pkg);
                // A raw source gives exactly one origin entry, and its key has no leading slash,
                // unlike the list-based kinds below.
                Assert.Equal(new[] { "T001" + ext }, origin.Keys);
                Assert.Equal(File.ReadAllBytes(file), origin["T001" + ext]);
                // For example, LUT with .3dl expects the .3dl bytes as its thumbnail, while LUT
                // with .cube expects an empty array.
                var expected = thumbnail == "inner" ? inner : thumbnail == "file" ? File.ReadAllBytes(file) : new byte[0];
                Assert.Equal(expected, pkg.Thumbnail);
            }
        }

        [Fact]
        public void Save_PackageOpenedToReadAndWrite_ReplacesTheOldFile()
        {
            var folder = TestData.NewFolder();
            var path = TestData.Pack(PKGSourceType.Video, ".mp4", p => p.SetContentFromPath(TestData.WriteFile(folder, "a.mp4", TestData.Bytes("a"))));
            var second = TestData.WriteFile(folder, "b.mp4", TestData.Bytes("b"));
            // The existing package is opened for reading and writing rather than created through
            // Pack. Saving replaces its "a" content, and T001.mp4 then holds the "b" bytes.
            using (var pkg = MYPKGFile.Open(path, FileMode.Open, FileAccess.ReadWrite))
            {
                pkg.SetContentFromPath(second);
                pkg.Save();
            }
            using (var pkg = TestData.Reopen(path, PKGSourceType.Video, ".mp4"))
                Assert.Equal(File.ReadAllBytes(second), TestData.Origin(pkg)["T001.mp4"]);
        }

        [Fact]
        public void XamlTitle_PackedWithResources_ExtractsEveryFile()
        {
            var folder = TestData.NewFolder();
            var logo = TestData.WriteFile(folder, "logo.png", TestData.Bytes("logo"));
            var jpg = TestData.WriteFile(folder, "main.xaml.jpg", TestData.Bytes("thumbnail"));
            var xaml = TestData.WriteFile(folder, "main.xaml", System.Text.Encoding.UTF8.GetBytes(
                "<UserControl><Grid><Image Source=\"C:\\titles\\logo.png\" /></Grid></UserControl>"));

            // The main file comes first in the list, followed by its resources. main.xaml.jpg is
            // the main file's name plus ".jpg", and it comes back as the thumbnail.
            var path = TestData.Pack(PKGSourceType.XAML, ".xaml", p => p.SetContentFromUriList(new List<string> { xaml, logo, jpg }));

            using (var pkg = TestData.Reopen(path, PKGSourceType.XAML, ".xaml"))
            {
                Assert.Equal(File.ReadAllBytes(jpg), pkg.Thumbnail);
                var origin = TestData.Origin(pkg);
                Assert.Equal(File.ReadAllBytes(logo), origin["/logo.png"]);
                Assert.Equal(File.ReadAllBytes(jpg), origin["/main.xaml.jpg"]);
                // The main file's Source now points at the resource written out beside it.
                var source = XElement.Load(new MemoryStream(origin["/main.xaml"])).Descendants("Image").Single().Attribute("Source").Value;
                Assert.Equal(File.ReadAllBytes(logo), File.ReadAllBytes(source));
            }
        }

        [Fact]
        public void PPT_FolderOfNumberedPages_ExtractsEveryPage()
        {
            var pages = Path.Combine(TestData.NewFolder(), "pages");
            // The file names are the page numbers, and 3.jpg shows that pages may mix formats.
            var files = new[] { "1.png", "2.png", "3.jpg" }.Select(n => TestData.WriteFile(pages, n, TestData.Bytes(n))).ToList();

            // Only the folder is listed, and every file inside it is packed.
            var path = TestData.Pack(PKGSourceType.PPT, ".ppt", p => p.SetContentFromUriList(new List<string> { pages }));

            using (var pkg = TestData.Reopen(path, PKGSourceType.PPT, ".ppt"))
            {
                var origin = TestData.Origin(pkg);
                Assert.Equal(3, origin.Count);
                foreach (var file in files)
                    Assert.Equal(File.ReadAllBytes(file), origin.Single(kv => kv.Key.StartsWith("/T001/") && kv.Key.EndsWith("/pages/" + Path.GetFileName(file))).Value);
                // The thumbnail is the page numbered half the page count: 3 / 2 = 1.
                Assert.Equal(File.ReadAllBytes(files[0]), pkg.Thumbnail);
            }
        }

        [Fact]
        public void MultiImage_ListOfFiles_ExtractsEveryFile()
        {
            var folder = TestData.NewFolder();
            var files = new[] { "a.png", "b.png" }.Select(n => TestData.WriteFile(folder, n, TestData.Bytes(n))).ToList();

            // ".png" here is only the head info's extension; each file comes back under its own
            // name.
            var path = TestData.Pack(PKGSourceType.MultiImageSource, ".png", p => p.SetContentFromUriList(files));

            using (var pkg = TestData.Reopen(path, PKGSourceType.MultiImageSource, ".png"))
            {
                var origin = TestData.Origin(pkg);
                Assert.Equal(new[] { "/a.png", "/b.png" }, origin.Keys.OrderBy(k => k));
                Assert.Equal(files.Select(File.ReadAllBytes), new[] { origin["/a.png"], origin["/b.png"] });
                // This kind keeps no thumbnail, so Thumbnail is an empty array.
                Assert.Empty(pkg.Thumbnail);
            }
        }

        [Fact]
        public void VirtualSet_RelativeSetFiles_PackedUnderNo()
        {
            var set = TestData.NewFolder();
            var names = new[] { "main.xml", "set.agp", "set.uproject", "cap/0.png", "cap/1.png" };
            foreach (var n in names) TestData.WriteFile(set, n, TestData.Bytes(n));
            // The current directory is process-wide, so the finally block restores it even when
            // Pack throws.
            var cwd = Environment.CurrentDirectory;
            string path;
            try
            {
                Environment.CurrentDirectory = set;
                // The "./" entries resolve against the set folder at pack time, and the "./cap"
                // folder brings in both of its files.
                path = TestData.Pack(PKGSourceType.VirtualSet, "", p => p.SetContentFromUriList(new List<string> { "./main.xml", "./set.agp", "./set.uproject", "./cap" }));
            }
            finally { Environment.CurrentDirectory = cwd; }

            using (var pkg = TestData.Reopen(path, PKGSourceType.VirtualSet, ""))
            {
                var origin = TestData.Origin(pkg);
                // .NET resolves the "./" away ("/T001/main.xml"); Mono keeps it ("/./T001/main.xml").
                foreach (var n in names)
                    Assert.Equal(File.ReadAllBytes(Path.Combine(set, n)), origin.Single(kv => kv.Key.EndsWith("/T001/" + n)).Value);
                // The thumbnail equals the bytes of whichever entry GetOriginTitle returns first.
                Assert.Equal(origin.First().Value, pkg.Thumbnail);
            }
        }
    }
}
