// Stand-in for the Direct2D renderer: the bitmap-source helpers the editor calls (choosing an image
// file and reading or setting the source of a GraphicsBitmap).
using System.IO;
using System.Windows.Forms;
using GraphicsEngine;

namespace D2DEngine
{
    public static class UIGraphicsHelper
    {
        private const string IMAGE_FILTER = "Images|*.png;*.jpg;*.jpeg;*.bmp;*.gif;*.tif;*.tiff|All files|*.*";

        /// <summary>
        /// Shows an open-file dialog for images, starting at currentPath. Returns the chosen file, or
        /// an empty string when cancelled.
        /// </summary>
        public static string BrowseBitmap(string currentPath)
        {
            using (var dlg = new OpenFileDialog())
            {
                dlg.Filter = IMAGE_FILTER;
                if (!string.IsNullOrEmpty(currentPath) && File.Exists(currentPath))
                {
                    dlg.InitialDirectory = Path.GetDirectoryName(Path.GetFullPath(currentPath));
                    dlg.FileName = Path.GetFileName(currentPath);
                }
                return dlg.ShowDialog() == DialogResult.OK ? dlg.FileName : "";
            }
        }

        /// <summary>
        /// Lets the user choose an image and makes it the bitmap's source. Returns False when
        /// cancelled, leaving the bitmap as it was.
        /// </summary>
        public static bool BrowseBitmap(GraphicsCompositionBase c, ref GraphicsBitmap b)
        {
            string szFile = BrowseBitmap(GetBitmapSource(b));
            if (string.IsNullOrEmpty(szFile))
                return false;
            SetBitmapSource(c, ref b, szFile);
            return true;
        }

        /// <summary>
        /// The source of a bitmap-source, or an empty string for any other bitmap or none.
        /// </summary>
        public static string GetBitmapSource(GraphicsBitmap b)
        {
            return (b as GraphicsBitmapSource)?.Source ?? "";
        }

        /// <summary>
        /// Sets the source on a bitmap-source in place; anything else is replaced by a new
        /// bitmap-source of composition c.
        /// </summary>
        public static void SetBitmapSource(GraphicsCompositionBase c, ref GraphicsBitmap b, string source)
        {
            if (b is GraphicsBitmapSource bs)
                bs.Source = source;
            else
                b = new GraphicsBitmapSource(c) { Source = source };
        }
    }
}
