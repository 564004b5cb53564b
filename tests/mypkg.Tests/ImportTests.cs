/*
 * Exercises ImportClass through its IImport interface: a source is packed into a .pkg with
 * TestData, converted into a fresh folder, and the files that come out are checked. A raw GT or
 * video source comes back as one file named after the package number, and the ".quicktime" case
 * shows the written extension can differ from the packed one. A virtual set is unpacked into a
 * subfolder named after its number. A missing package or output folder yields false and a message
 * box. The Convert helper runs every call alongside a watcher thread that closes any open form.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Import;
using Xunit;

namespace mypkg.Tests
{
    public class ImportTests
    {
        // Convert through the interface, as a COM host does. On failure Convert shows a message box
        // and waits for the person to press OK; here a watcher closes the box as that person would.
        static bool Convert(string package, string folder, out bool boxShown)
        {
            bool shown = false, done = false;
            // The watcher polls every 50 ms until done is set. Each form found marks shown and is
            // closed through BeginInvoke, so Close runs on the form's own thread, not on the
            // watcher.
            var watcher = new Thread(() =>
            {
                // A volatile read is needed so the loop sees the write made in the finally block
                // on the test thread.
                while (!Volatile.Read(ref done))
                {
                    Thread.Sleep(50);
                    foreach (var form in Application.OpenForms.Cast<Form>().ToList())
                    {
                        shown = true;
                        form.BeginInvoke(new Action(form.Close));
                    }
                }
            }) { IsBackground = true };
            watcher.Start();
            // The finally block sets done before Join so the loop can end. It copies shown only
            // after Join, once the watcher can no longer change it.
            try { return ((IImport)new ImportClass()).Convert(package, folder); }
            finally { Volatile.Write(ref done, true); watcher.Join(); boxShown = shown; }
        }

        [Theory]
        [InlineData(PKGSourceType.GT, ".gtzip", "T001.gtzip")]
        [InlineData(PKGSourceType.Video, ".quicktime", "T001.mov")]
        public void Convert_WritesOriginFileIntoFolder(PKGSourceType type, string ext, string written)
        {
            var file = TestData.WriteFile(TestData.NewFolder(), "source" + ext, TestData.Bytes(ext));
            var package = TestData.Pack(type, ext, p => p.SetContentFromPath(file));
            var outFolder = TestData.NewFolder();

            // The discard ignores whether a box appeared; this test only checks the result and the
            // files written.
            Assert.True(Convert(package, outFolder, out _));

            // Exactly one file is expected in the output folder, which shows nothing else is
            // written beside it.
            Assert.Equal(new[] { written }, Directory.GetFiles(outFolder).Select(Path.GetFileName));
            Assert.Equal(File.ReadAllBytes(file), File.ReadAllBytes(Path.Combine(outFolder, written)));
        }

        [Fact]
        public void Convert_VirtualSet_WritesIntoSubfolderNamedAfterPackage()
        {
            var folder = TestData.NewFolder();
            var zip = Path.Combine(folder, "set.zip");
            // Two files are zipped into set.zip in the same folder, and the zip itself is the
            // packed content.
            Tools.ZipUtil.CompressZip(zip, new[] { "config.xml", "thumbnail.jpg" }.Select(n => TestData.WriteFile(folder, n, TestData.Bytes(n))).ToList());
            // "Studio1" is the package number, and it becomes the subfolder name checked below.
            var package = TestData.Pack(PKGSourceType.VirtualSet, ".zip", p => p.SetContentFromPath(zip), "Studio1");
            var outFolder = TestData.NewFolder();

            Assert.True(Convert(package, outFolder, out _));

            var sub = Path.Combine(outFolder, "Studio1");
            // The names are sorted because Directory.GetFiles gives no fixed order.
            Assert.Equal(new[] { "config.xml", "thumbnail.jpg" }, Directory.GetFiles(sub).Select(Path.GetFileName).OrderBy(n => n));
            Assert.Equal(File.ReadAllBytes(Path.Combine(folder, "config.xml")), File.ReadAllBytes(Path.Combine(sub, "config.xml")));
        }

        [Theory]
        [InlineData(true, false)]
        [InlineData(false, true)]
        public void Convert_MissingPackageOrFolder_ShowsBoxAndGivesFalse(bool packageExists, bool folderExists)
        {
            var folder = TestData.NewFolder();
            var file = TestData.WriteFile(folder, "a.png", TestData.Bytes("a"));
            // In each case exactly one of the two inputs is missing: with (true, false) only the
            // output folder is absent, and with (false, true) only the package is.
            var package = packageExists ? TestData.Pack(PKGSourceType.Image, ".png", p => p.SetContentFromPath(file)) : Path.Combine(folder, "missing.pkg");
            var outFolder = folderExists ? TestData.NewFolder() : Path.Combine(folder, "missing");

            Assert.False(Convert(package, outFolder, out bool boxShown));
            Assert.True(boxShown);
        }
    }
}
