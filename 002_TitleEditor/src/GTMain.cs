using GraphicsEngine;

namespace TitleEditor
{
    /// <summary>
    /// The editor's engine objects: the renderer factory, a device for the user interface's own
    /// drawing (font lists) and the preview that renders gallery thumbnails.
    /// </summary>
    public static class GTMain
    {
        public static GraphicsFactory Factory { get; private set; }
        public static GraphicsDevice UIDevice { get; private set; }
        public static GraphicsPreview Preview { get; private set; }

        public static void Startup()
        {
            Factory = new D2DEngine.D2DFactory(25, 1);
            // The selection's rotate handle shows "resource:rotate32"; the bitmap cache looks the name up in lower case.
            var rotate = new System.IO.MemoryStream();
            My.Resources.Resources.rotate32.Save(rotate, System.Drawing.Imaging.ImageFormat.Png);
            Factory.Device.BitmapCache.AddResource("rotate32", rotate);
            UIDevice = Factory.CreateDevice();
            Preview = new GraphicsPreview(Factory.Device);
        }

        public static void Shutdown()
        {
            if (Preview != null)
                Preview.Dispose();
            if (UIDevice != null)
                UIDevice.Dispose();
            if (Factory != null)
                Factory.Dispose();
            Preview = null;
            UIDevice = null;
            Factory = null;
        }
    }
}
