using System;
using System.IO;
using System.Runtime.InteropServices;
using GraphicsEngine;
using ImageMagick;

namespace TitleEditor
{
    /// <summary>
    /// Turns a layered Photoshop file into a document: one image object per visible layer, at the
    /// layer's offset and size, in the layers' order (the first PSD layer is the bottom one).
    /// </summary>
    public static class PSDImport
    {
        /// <summary>
        /// Writes the layers as PNG files and the document as a .gtxml into a new temporary folder,
        /// and returns the .gtxml's path.
        /// </summary>
        public static string Import(string path)
        {
            LoadNativeLibrary();
            string folder = Path.Combine(Path.GetTempPath(), "PSDImport", Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            string szDocument = Path.Combine(folder, Path.GetFileNameWithoutExtension(path) + ".gtxml");

            using (var images = new MagickImageCollection(path))
            // The document is only built and saved here, so the no-op device serves.
            using (var factory = new DummyFactory())
            // The first image of a layered PSD is the merged one, which gives the canvas size.
            using (var composition = new GraphicsComposition(factory.Device, new GraphicsSize((int)images[0].Width, (int)images[0].Height)))
            {
                LayerObject layer = composition.AddLayer();
                for (int i = images.Count > 1 ? 1 : 0; i < images.Count; i++)
                {
                    IMagickImage<byte> image = images[i];
                    if (image.GetArtifact("psd:layer.visible") == "0")
                        continue;

                    int x = image.Page.X, y = image.Page.Y;
                    // The name must not end in digits: the bitmap cache reads such a name as the
                    // first frame of a numbered sequence.
                    string szFile = Path.Combine(folder, i.ToString("000") + "_layer.png");
                    image.ResetPage();
                    image.Write(szFile, MagickFormat.Png);

                    var img = new ImageObject(layer.Composition);
                    ((GraphicsBitmapSource)img.Bitmap).Source = szFile;
                    img.Location = new GraphicsVector(x, y, 0);
                    img.Dimensions = new GraphicsVector(image.Width, image.Height, 0);
                    string szName = image.Label;
                    if (!string.IsNullOrEmpty(szName))
                        img.Name = composition.CheckUniqueName(szName, img) ? szName : composition.CreateUniqueName(szName, img);
                    layer.Composition.Add(img, true);
                }

                composition.ToDocument().Save(szDocument);
            }

            return szDocument;
        }

        [DllImport("libdl.so.2")]
        private static extern IntPtr dlopen(string filename, int flags);

        /// <summary>
        /// On Linux, Magick.NET's native library carries its own GLib, fontconfig etc. and exports
        /// them; Mono loads P/Invoke libraries globally. Loaded after System.Drawing's libgdiplus,
        /// its start-up binds to the system GLib and aborts; loaded before, it takes over
        /// libgdiplus' fonts. So libgdiplus is loaded first, then this library bound to its own
        /// symbols (RTLD_DEEPBIND); Mono's own load of the same file then returns this one.
        /// Runs before any other use of Magick.NET.
        /// </summary>
        internal static void LoadNativeLibrary()
        {
            if (!RuntimeInformation.IsOSPlatform(OSPlatform.Linux))
                return;
            new System.Drawing.Bitmap(1, 1).Dispose();
            string arch = RuntimeInformation.ProcessArchitecture == Architecture.Arm64 ? "arm64" : "x64";
            string szFile = Path.Combine(Path.GetDirectoryName(typeof(MagickImage).Assembly.Location), "libMagick.Native-Q8-" + arch + ".dll.so");
            const int RTLD_NOW = 2, RTLD_DEEPBIND = 8;
            dlopen(szFile, RTLD_NOW | RTLD_DEEPBIND);
        }
    }
}
