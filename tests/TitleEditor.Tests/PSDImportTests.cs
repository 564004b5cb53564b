/*
 * Builds a three-layer PSD with Magick.NET, hides its middle layer by patching the written bytes,
 * then imports it through PSDImport and opens it in a GraphicsComposition on a DummyFactory
 * device. The checks expect the document to take the merged image's 200×100 size. They also expect
 * one layer object whose inner composition holds an image object for each visible layer, named
 * after the layer label, placed at its page offset, sized to it and carrying a PNG bitmap of that
 * size.
 */
using System.IO;
using System.Linq;
using GraphicsEngine;
using ImageMagick;
using Xunit;

namespace TitleEditor.Tests
{
    public class PSDImportTests
    {
        [Fact]
        public void Import_GivesOneImageObjectPerVisibleLayer()
        {
            PSDImport.LoadNativeLibrary(); // before the test's own use of Magick.NET
            string psd = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".psd");
            using (var images = new MagickImageCollection())
            {
                images.Add(new MagickImage(MagickColors.White, 200, 100)); // the merged image
                AddLayer(images, "Red", MagickColors.Red, 10, 20, 50, 40);
                AddLayer(images, "Hidden", MagickColors.Blue, 100, 50, 30, 30);
                AddLayer(images, "Green", MagickColors.Lime, 120, 10, 60, 70);
                images.Write(psd, MagickFormat.Psd);
            }
            // The PSD writer keeps every layer visible: set the hidden flag (bit 1 of the flags
            // byte, 10 bytes after the "8BIM" blend signature) in the second layer record.
            byte[] b = File.ReadAllBytes(psd);
            // The range stops four bytes short of the end so that i + 3 stays inside the array.
            // ElementAt(1) takes the second signature found, which the test treats as the record
            // of the "Hidden" layer.
            int record = Enumerable.Range(0, b.Length - 4).Where(i => b[i] == '8' && b[i + 1] == 'B' && b[i + 2] == 'I' && b[i + 3] == 'M').ElementAt(1);
            // The OR sets only the hidden bit and leaves the writer's other flag bits unchanged.
            b[record + 10] |= 2;
            File.WriteAllBytes(psd, b);

            using (var factory = new DummyFactory())
            using (var c = new GraphicsComposition(factory.Device, factory.OpenDocument(PSDImport.Import(psd))))
            {
                Assert.Equal(new GraphicsSize(200, 100), c.Size);
                // Single() fails unless exactly one LayerObject sits at the top level, and Cast
                // throws if any inner object is not an ImageObject.
                ImageObject[] objects = c.Objects.OfType<LayerObject>().Single().Composition.Objects.Cast<ImageObject>().ToArray();
                // The names keep the layer order with "Hidden" left out, so indexes 0 and 1 below
                // are Red and Green.
                Assert.Equal(new[] { "Red", "Green" }, objects.Select(o => o.Name));
                Assert.Equal(new GraphicsVector(10, 20, 0), objects[0].Location);
                Assert.Equal(new GraphicsVector(50, 40, 0), objects[0].Dimensions);
                Assert.Equal(new GraphicsVector(120, 10, 0), objects[1].Location);
                Assert.Equal(new GraphicsVector(60, 70, 0), objects[1].Dimensions);
                // The bitmap's Source is read back by Magick.NET to check its encoded format and
                // pixel size.
                var png = new MagickImageInfo(((GraphicsBitmapSource)objects[1].Bitmap).Source);
                Assert.Equal(MagickFormat.Png, png.Format);
                Assert.Equal(60u, png.Width);
                Assert.Equal(70u, png.Height);
            }
        }

        private static void AddLayer(MagickImageCollection images, string name, MagickColor color, int x, int y, uint w, uint h)
        {
            var layer = new MagickImage(color, w, h);
            layer.Page = new MagickGeometry(x, y, w, h);
            layer.Label = name;
            images.Add(layer);
        }
    }
}
