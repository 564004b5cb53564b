using System.Drawing;

namespace GraphicsUI
{
    /// <summary>
    /// The colours of a theme. The static members read the current theme (ThemeManager.Theme).
    /// </summary>
    public class UITheme
    {
        // Dialog and tab-strip background.
        public Color Back = Color.FromArgb(40, 81, 155);
        // Menus, headers and the dialogs' button bar.
        public Color Menu = Color.FromArgb(26, 60, 117);
        // Hovered and checked items.
        public Color Light = Color.FromArgb(39, 90, 176);

        public static Color BackColor
        {
            get
            {
                return ThemeManager.Theme.Back;
            }
        }

        public static Color MenuColor
        {
            get
            {
                return ThemeManager.Theme.Menu;
            }
        }
    }
}
