/*
 * Drives the editor's fill, stroke and text controls the way a user would, then checks the changed
 * object property, its survival through a save and reopen, and its reversal by undo. Each test
 * starts the editor with Editor.Run and draws an object with the local Draw helper. It reaches
 * private manager fields and methods through the statically imported Field, Invoke, Raise and
 * Click helpers. Modal dialogs are answered by WhenShown callbacks, registered before the click
 * that opens them. Tests that change the saved RecentColors setting keep its old value and write
 * it back in a finally block, so later runs start from the same state.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using C1.Win.C1Ribbon;
using GraphicsEngine;
using Xunit;
using static TitleEditor.Tests.Editor;

namespace TitleEditor.Tests
{
    /// <summary>
    /// Fill and stroke brushes and text formatting, driven through the
    /// ribbon controls the managers wire, on objects drawn with the editor's tools.
    /// </summary>
    public class BrushTextJobTests
    {
        // Arms a tool and drags it over the preview, as a person draws an object; returns the object.
        private static T Draw<T>(frmmain form, ToolStripButton tool) where T : GraphicsObject
        {
            // The tool is armed first so that the mouse sequence below is handled as drawing with
            // it.
            tool.PerformClick();
            Control preview = form.pctPreview;
            // The press is 60 px left of and 30 px above the preview's centre, the first move is
            // through the centre, and the last move and the release are 60 px right and 30 px
            // below. For a 400x300 preview that is a drag from (140,120) to (260,180), a 120x60
            // box.
            foreach (var m in new[] { Tuple.Create("OnMouseDown", -60, -30), Tuple.Create("OnMouseMove", 0, 0), Tuple.Create("OnMouseMove", 60, 30), Tuple.Create("OnMouseUp", 60, 30) })
                Raise(preview, m.Item1, new MouseEventArgs(MouseButtons.Left, 1, preview.Width / 2 + m.Item2, preview.Height / 2 + m.Item3, 0));
            // Lets messages queued by the drag run before the selection is read.
            Application.DoEvents();
            // The new object is read back as the first selected one; the cast throws if the tool
            // produced another type.
            return (T)form.m_Objects.GetFirstSelectedObject();
        }

        private static void Undo(frmmain form)
        {
            // Undo goes through the ribbon's large undo button, the same handler a user click
            // reaches, and pending messages are pumped before the caller asserts.
            Click(form.cmdUndoBig);
            Application.DoEvents();
        }

        private static ColorF Rgb(Color c, float a = 1f)
        {
            // Turns a 0–255 colour into the engine's 0–1 float colour so it compares equal to
            // brush colours. The colour's own alpha is ignored in favour of a, so Rgb(Color.Red,
            // 0.4f) is (1, 0, 0, 0.4).
            return new ColorF(c.R / 255f, c.G / 255f, c.B / 255f, a);
        }

        [Fact]
        public void FillColour_PaletteAlphaTransparent_UndoneSavedAndRecentKept()
        {
            // The saved recent-colours setting is changed by picking colours, so its old value is
            // kept for the finally block.
            string recent = My.MySettings.Default.RecentColors;
            try
            {
                Editor.Run(form =>
                {
                    var rect = Draw<RectangleObject>(form, form.toolRectangle);
                    var fill = Field<UIBrushManager>(form, "m_FillBrush");
                    // Pick is called by reflection on the fill's colour picker, as if a palette
                    // swatch were chosen; the fill becomes a solid colour.
                    Invoke(Field<RibbonColorPickerItem>(fill, "m_ColorPicker"), "Pick", Color.Red);
                    Assert.Equal(GraphicsBrushType.Color, rect.Fill.Type);
                    Assert.Equal(Rgb(Color.Red), rect.Fill.Color);

                    var alpha = Field<UITrackTextBar>(fill, "m_ColorPickerAlpha");
                    // A mouse-down comes before the Value change, as a user drag begins with one.
                    // The bar's value 40 then reaches the fill as alpha 0.4.
                    Raise(alpha.tbValue, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0));
                    alpha.tbValue.Value = 40;
                    Assert.Equal(Rgb(Color.Red, 0.4f), rect.Fill.Color);
                    // One undo removes only the alpha change, leaving the fill opaque red.
                    Undo(form);
                    Assert.Equal(Rgb(Color.Red), rect.Fill.Color);

                    // Transparent switches the brush type to None instead of setting alpha to
                    // zero.
                    Click(Field<RibbonButton>(fill, "m_Transparent"));
                    Assert.Equal(GraphicsBrushType.None, rect.Fill.Type);
                    // The reloaded document is searched by the rectangle's name, and its fill must
                    // still be of type None.
                    Reopen(form, r => Assert.Equal(GraphicsBrushType.None, ((RectangleObject)r.FindObject(rect.Name)).Fill.Type));
                    // Undoing Transparent brings back the Color brush.
                    Undo(form);
                    Assert.Equal(GraphicsBrushType.Color, rect.Fill.Type);
                });
                // The next run reads the recent colours from the saved settings.
                My.MySettings.Default.Reload();
                // The newest recent colour comes first as eight hex digits of its ARGB value; for
                // Color.Red that is FFFF0000.
                Assert.StartsWith(Color.Red.ToArgb().ToString("X8"), My.MySettings.Default.RecentColors);
            }
            finally
            {
                // Restores the setting whether the test passed or failed, and saves it so the next
                // run reads the old list.
                My.MySettings.Default.RecentColors = recent;
                My.MySettings.Default.Save();
            }
        }

        [Fact]
        public void MoreColours_DialogColourApplied()
        {
            // The More dialog also adds to the recent colours, so the setting is kept and restored
            // the same way.
            string recent = My.MySettings.Default.RecentColors;
            try
            {
                Editor.Run(form =>
                {
                    var rect = Draw<RectangleObject>(form, form.toolRectangle);
                    var stroke = Field<UIBrushManager>(form, "m_StrokeBrush");
                    // The answer is registered before the More button is clicked, because the
                    // modal colour dialog holds that click until it closes.
                    WhenShown<GraphicsUI.frmColorDialog>(f => true, f =>
                    {
                        // Alpha 128 on blue is written by the engine as #800000FF.
                        f.SelectedColor = Color.FromArgb(128, Color.Blue);
                        // The OK button is found by the text Lang gives for "OK", not by a fixed
                        // caption.
                        Find<Button>(f, b => b.Text == Lang.GetText("OK", "")).PerformClick();
                    });
                    Click(Field<RibbonButton>(stroke, "m_ColorPickerMore"));
                    // Compared as the engine writes colours (#AARRGGBB).
                    Assert.Equal("#800000FF", rect.StrokeBrush.Color.ToString());
                    Reopen(form, r => Assert.Equal("#800000FF", ((RectangleObject)r.FindObject(rect.Name)).StrokeBrush.Color.ToString()));
                    Undo(form);
                    // After undo the stroke must be anything but the half-transparent blue.
                    Assert.NotEqual("#800000FF", rect.StrokeBrush.Color.ToString());
                });
            }
            finally
            {
                My.MySettings.Default.RecentColors = recent;
                My.MySettings.Default.Save();
            }
        }

        [Fact]
        public void Gradient_StopsAngleRadialColourFromTheDropDown()
        {
            Editor.Run(form =>
            {
                var rect = Draw<RectangleObject>(form, form.toolRectangle);
                var fill = Field<UIBrushManager>(form, "m_FillBrush");
                // The swatch in column 6 of row 2 (18 px cells).
                Color picked = GraphicsUI.Paint.UIColorTable.StandardColors[30];
                WhenShown<frmGradient>(f => true, f =>
                {
                    f.cboGradientType.SelectedIndex = 1; // Radial
                    f.tAngle.txtValue.Text = "45";
                    // One stop is added; the assertion below expects three stops in all.
                    f.cmdAddStop.PerformClick();
                    // The picker drops down its colours; the added stop takes the one clicked there.
                    Raise(f.cColor, "OnClick", EventArgs.Empty);
                    // Mono lists every tool strip in ToolStripManager; the picker's drop-down is the plain one shown.
                    var shown = (System.Collections.Generic.List<WeakReference>)typeof(ToolStripManager).GetField("toolstrips", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
                    // The exact type check leaves out menus and other subclasses. Last takes the
                    // most recently registered visible drop-down.
                    var dd = shown.Select(w => w.Target).OfType<ToolStripDropDown>().Last(d => d.GetType() == typeof(ToolStripDropDown) && d.Visible);
                    var grid = ((ToolStripControlHost)dd.Items[0]).Control.Controls.OfType<GraphicsUI.UIColorGrid>().First();
                    // 6 × 18 + 5 = 113 px across and 2 × 18 + 5 = 41 px down is 5 px inside the
                    // cell at column 6, row 2.
                    Raise(grid, "OnMouseClick", new MouseEventArgs(MouseButtons.Left, 1, 6 * 18 + 5, 2 * 18 + 5, 0));
                    // OK is pressed with the mouse: its messages go through the dialog's modal loop.
                    var post = typeof(Control).Assembly.GetType("System.Windows.Forms.XplatUI").GetMethods(BindingFlags.NonPublic | BindingFlags.Static).First(m => m.Name == "PostMessage" && m.GetParameters().Length == 4);
                    foreach (int msg in new[] { 0x201, 0x202 })
                        post.Invoke(null, new object[] { f.cmdOK.Handle, msg, (IntPtr)(msg == 0x201 ? 1 : 0), (IntPtr)(5 << 16 | 5) });
                });
                // This click opens frmGradient, which the callback above fills in and closes.
                Click(Field<RibbonButton>(fill, "m_Gradient"));
                Assert.Equal(GraphicsBrushType.RadialGradient, rect.Fill.Type);
                Assert.Equal(45f, rect.Fill.GradientAngle);
                Assert.Equal(3, rect.Fill.Stops.Count);
                // Stop 1 must carry the colour picked from the grid.
                Assert.Equal(Rgb(picked), ((GraphicsGradientStop)rect.Fill.Stops[1]).Color);

                Reopen(form, r =>
                {
                    GraphicsBrush saved = ((RectangleObject)r.FindObject(rect.Name)).Fill;
                    Assert.Equal(GraphicsBrushType.RadialGradient, saved.Type);
                    Assert.Equal(45f, saved.GradientAngle);
                    Assert.Equal(3, saved.Stops.Count);
                    Assert.Equal(Rgb(picked), ((GraphicsGradientStop)saved.Stops[1]).Color);
                });
                Undo(form);
                // One undo reverts the whole dialog result, back to the solid fill the rectangle
                // was drawn with.
                Assert.Equal(GraphicsBrushType.Color, rect.Fill.Type);
            });
        }

        [Fact]
        public void Picture_TextureBrowseScaleSizeModeWrap()
        {
            // A random folder for each run keeps the picture paths unique.
            string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(folder);
            string picture = Path.Combine(folder, "picture.png");
            // A blank 4x4 PNG is enough to serve as a texture source.
            new Bitmap(4, 4).Save(picture);
            // Browsing starts in the folder of the typed source. A folder without pictures: the
            // file dialog's thumbnail thread can hang once PSD import has loaded Magick.NET.
            string typed = Path.Combine(Directory.CreateDirectory(Path.Combine(folder, "start")).FullName, "notes.txt");
            File.WriteAllText(typed, "");
            try
            {
                Editor.Run(form =>
                {
                    var rect = Draw<RectangleObject>(form, form.toolRectangle);
                    var fill = Field<UIBrushManager>(form, "m_FillBrush");
                    string texture = null;
                    WhenShown<frmBitmap>(f => true, f =>
                    {
                        // Selecting the first built-in texture fills txtSource with its path,
                        // which is kept to check later that the file exists.
                        f.lstTextures.Items[0].Selected = true;
                        texture = f.txtSource.Text;
                        // The source is then replaced by the text file so that Browse starts in
                        // the "start" folder.
                        f.txtSource.Text = typed;
                        // The file dialog, once it shows the typed file's name: the picture's path typed in.
                        Func<Form, ComboBox> fileName = d => Find<ComboBox>(d, c => c.Text == Path.GetFileName(typed));
                        // This is registered inside the bitmap dialog's callback because the file
                        // dialog appears only once Browse is clicked below.
                        WhenShown<Form>(d => fileName(d) != null, d =>
                        {
                            fileName(d).Text = picture;
                            // Button text is compared with mnemonic ampersands removed.
                            Find<Button>(d, b => b.Text.Replace("&", "") == "Open").PerformClick();
                        });
                        f.cmdBrowse.PerformClick();
                        // Stretch is the engine's only size mode.
                        f.cboSizeMode.SelectedIndex = f.cboSizeMode.FindStringExact(Lang.GetText(GraphicsSizeMode.Stretch.ToString()));
                        f.cboWrapX.SelectedIndex = f.cboWrapX.FindStringExact(Lang.GetText(GraphicsWrap.Mirror.ToString()));
                        f.txtScaleX.Text = "2";
                        f.txtScaleY.Text = "0.5";
                        f.cmdOK.PerformClick();
                    });
                    Click(Field<RibbonButton>(fill, "m_Bitmap"));
                    // The built-in texture picked first must point to a file on disk.
                    Assert.True(File.Exists(texture));
                    Assert.Equal(GraphicsBrushType.Bitmap, rect.Fill.Type);
                    Assert.Equal(picture, ((GraphicsBitmapSource)rect.Fill.Bitmap).Source);
                    Assert.Equal(GraphicsSizeMode.Stretch, rect.Fill.BitmapSizeMode);
                    Assert.Equal(GraphicsWrap.Mirror, rect.Fill.WrapX);
                    // Only X was set to Mirror; Y keeps Clamp, so each wrap axis is set on its
                    // own.
                    Assert.Equal(GraphicsWrap.Clamp, rect.Fill.WrapY);
                    // The scale texts "2" and "0.5" end up as the vector (2, 0.5).
                    Assert.Equal(new GraphicsVector2(2, 0.5f), rect.Fill.BitmapScale);

                    Reopen(form, r =>
                    {
                        GraphicsBrush saved = ((RectangleObject)r.FindObject(rect.Name)).Fill;
                        Assert.Equal(GraphicsBrushType.Bitmap, saved.Type);
                        Assert.Equal(picture, ((GraphicsBitmapSource)saved.Bitmap).Source);
                        Assert.Equal(new GraphicsVector2(2, 0.5f), saved.BitmapScale);
                    });
                    Undo(form);
                    Assert.Equal(GraphicsBrushType.Color, rect.Fill.Type);
                });
            }
            finally
            {
                // The folders stay: Mono's file dialog opens the last folder it showed, and one deleted hangs it.
                File.Delete(picture);
                File.Delete(typed);
            }
        }

        [Fact]
        public void Stroke_ThicknessDashCornersFromContextMenu()
        {
            Editor.Run(form =>
            {
                var rect = Draw<RectangleObject>(form, form.toolRectangle);
                // Pick selects a combo entry by its text; the dash and corner entries are looked
                // up through Lang.
                Pick(form.cboStrokeThickness, "4");
                Pick(form.cboStrokeStyle, Lang.GetText("Dash"));
                Pick(form.cboStrokeCorners, Lang.GetText("Square"));
                Assert.Equal(4f, rect.StrokeThickness);
                Assert.Equal(GraphicsDashStyle.Dash, rect.StrokeStyle.DashStyle);
                Assert.Equal(GraphicsCornerStyle.Square, rect.CornerStyle);

                Reopen(form, r =>
                {
                    var saved = (RectangleObject)r.FindObject(rect.Name);
                    Assert.Equal(4f, saved.StrokeThickness);
                    Assert.Equal(GraphicsDashStyle.Dash, saved.StrokeStyle.DashStyle);
                    Assert.Equal(GraphicsCornerStyle.Square, saved.CornerStyle);
                });
                Undo(form);
                // Rounded is the corner style the rectangle had before Square was picked.
                Assert.Equal(GraphicsCornerStyle.Rounded, rect.CornerStyle);

                // The context menu's "Edit stroke" opens the stroke brush menu.
                bool opened = false;
                // The flag records that the stroke brush menu raised its DropDown event.
                form.mnuStrokeBrush.DropDown += (s, e) => opened = true;
                // Every context menu item whose text equals the Lang text for EditStroke is
                // clicked.
                foreach (ToolStripItem item in form.ctxRightClick.Items)
                    if (item.Text == Lang.GetText("EditStroke"))
                        item.PerformClick();
                Assert.True(opened);
            });
        }

        [Fact]
        public void Text_FontFromSelectorSizeWeight()
        {
            Editor.Run(form =>
            {
                var txt = Draw<TextObject>(form, form.toolText);
                // The ribbon combo hosts a UIFontComboBox; raising its click opens a
                // frmFontSelector.
                var box = (UIFontComboBox)form.cboRFontName.Control;
                string family = txt.FontFamily;
                Raise(box, "OnClick", EventArgs.Empty);
                // Single fails if the click opened no selector or more than one.
                var selector = Application.OpenForms.OfType<frmFontSelector>().Single();
                // A click on the first row (30 pixels each) that shows another font than the box and its selected item picks it.
                int top = Field<ScrollBar>(selector, "_vertScroll").Value, row = 0;
                while ((string)box.Items[top + row] == box.Text || (string)box.Items[top + row] == (string)box.SelectedItem) row++;
                // x 20 and y = row × 30 + 15 hit the middle of that row; row 1 gives y 45.
                Raise(selector, "OnMouseClick", new MouseEventArgs(MouseButtons.Left, 1, 20, row * 30 + 15, 0));
                Assert.Equal(top + row, box.SelectedIndex);
                Assert.Equal(box.GetSelectedFont().FamilyName, txt.FontFamily);
                Assert.NotEqual(family, txt.FontFamily);

                // Setting the hosted box's text to 48 applies that size to the text object.
                form.cboRFontSize.Control.Text = "48";
                Pick(form.cboFontWeight, GraphicsFontWeight.Bold.ToString());
                Assert.Equal(48f, txt.FontSize);
                Assert.Equal(GraphicsFontWeight.Bold, txt.FontWeight);

                Reopen(form, r =>
                {
                    var saved = (TextObject)r.FindObject(txt.Name);
                    Assert.Equal(txt.FontFamily, saved.FontFamily);
                    Assert.Equal(48f, saved.FontSize);
                    Assert.Equal(GraphicsFontWeight.Bold, saved.FontWeight);
                });
                // There were three changes (family, size and weight), so three undos bring back
                // the drawn state.
                Undo(form);
                Undo(form);
                Undo(form);
                Assert.Equal(family, txt.FontFamily);
                Assert.NotEqual(48f, txt.FontSize);
                Assert.NotEqual(GraphicsFontWeight.Bold, txt.FontWeight);
            });
        }

        [Fact]
        public void Text_StyleTogglesAlignWrapAutoSizeLineHeight()
        {
            Editor.Run(form =>
            {
                var txt = Draw<TextObject>(form, form.toolText);
                // The settings XML captures the object's whole starting state, to be compared
                // after the undos.
                string before = txt.ToXML(new System.Xml.XmlDocument(), GraphicsXMLFlags.Settings).OuterXml;
                GraphicsAutoSize autoSize = txt.AutoSize;
                GraphicsWordWrapping wrap = txt.WordWrapping;
                // Each toggle is clicked once from the state the new text object starts in.
                foreach (RibbonToggleButton b in new[] { form.cmdItalic, form.cmdUnderline, form.cmdStrikethrough, form.cmdUppercase, form.cmdRTL, form.cmdTextRight, form.cmdTextVAlignBottom, form.cmdWordWrapping })
                    Click(b);
                // Each auto-size entry carries its enum value in Tag; only WidthAndHeight is
                // clicked.
                foreach (RibbonToggleButton b in form.mnuTextAutoSize.Items)
                    if ((GraphicsAutoSize)b.Tag == GraphicsAutoSize.WidthAndHeight)
                        Click(b);
                var lineHeight = Field<UITrackTextBar>(Field<UITextManager>(form, "m_Text"), "m_LineHeightValue");
                Raise(lineHeight.tbValue, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0));
                // A value of 150 is expected as a line spacing of 1.5.
                lineHeight.tbValue.Value = 150;

                Action<TextObject> check = t =>
                {
                    Assert.Equal(GraphicsFontStyle.Italic, t.FontStyle);
                    // Decorations are expected in click order: underline, then strikethrough.
                    Assert.Equal(new[] { GraphicsTextDecorationLocation.Underline, GraphicsTextDecorationLocation.StrikeThrough }, Enumerable.Range(0, t.TextDecorations.Count).Select(i => ((GraphicsTextDecoration)t.TextDecorations[i]).Location).ToArray());
                    // Uppercase is a flag, so masking ignores any other effect bits.
                    Assert.Equal(GraphicsTextEffect.Uppercase, t.TextEffect & GraphicsTextEffect.Uppercase);
                    Assert.Equal(GraphicsReadingDirection.RightToLeft, t.ReadingDirection);
                    Assert.Equal(GraphicsTextAlign.Right, t.TextAlign);
                    Assert.Equal(GraphicsVerticalAlign.Bottom, t.VerticalAlign);
                    // Word wrapping only has to differ from its start, since the toggle flips it.
                    Assert.NotEqual(wrap, t.WordWrapping);
                    Assert.Equal(GraphicsAutoSize.WidthAndHeight, t.AutoSize);
                    Assert.Equal(1.5f, t.LineSpacing);
                };
                check(txt);
                Reopen(form, r => check((TextObject)r.FindObject(txt.Name)));
                // Every change can be undone.
                for (int i = 0; i < 10; i++)
                    Undo(form);
                Assert.Equal(before, txt.ToXML(new System.Xml.XmlDocument(), GraphicsXMLFlags.Settings).OuterXml);
            });
        }
    }
}
