using System.Windows.Forms;

namespace GraphicsUI
{
    /// <summary>
    /// Holds the current theme and applies it to forms.
    /// </summary>
    public static class ThemeManager
    {
        /// <summary>
        /// The palette modes under the name the dialogs use; same values as UIButtonPaletteMode.
        /// </summary>
        public static class PaletteModes
        {
            public const UIButtonPaletteMode Global = UIButtonPaletteMode.Global;
        }

        public static UITheme Theme { get; } = new UITheme();

        /// <summary>
        /// Gives every UIButton in Global mode on the form flat theme styling: no border, and
        /// hover and pressed colours a shade lighter than its BackColor. Buttons in
        /// InheritFlatStyle mode keep their own colours.
        /// </summary>
        public static void SetupForm(Form f)
        {
            SetupControls(f.Controls);
        }

        internal static void SetupControls(Control.ControlCollection controls)
        {
            foreach (Control c in controls)
            {
                var b = c as UIButton;
                if (b is not null && b.PaletteMode == UIButtonPaletteMode.Global)
                {
                    b.FlatStyle = FlatStyle.Flat;
                    b.UseVisualStyleBackColor = false;
                    b.FlatAppearance.BorderSize = 0;
                    b.FlatAppearance.MouseOverBackColor = Paint.UIColorTable.Highlight(b.BackColor);
                    b.FlatAppearance.MouseDownBackColor = b.FlatAppearance.MouseOverBackColor;
                }
                SetupControls(c.Controls);
            }
        }
    }
}
