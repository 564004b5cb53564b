using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using C1.Win.C1Ribbon;
using GraphicsEngine;
using Xunit;

namespace TitleEditor.Tests
{
    /// <summary>
    /// Issue 10, first half: fill and stroke brushes and text formatting, driven through the
    /// ribbon controls the managers wire, on objects drawn with the editor's tools.
    /// </summary>
    public class BrushTextJobTests
    {
        private const BindingFlags Any = BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance;

        // Arms a tool and drags it over the preview, as a person draws an object; returns the object.
        private static T Draw<T>(frmmain form, ToolStripButton tool) where T : GraphicsObject
        {
            tool.PerformClick();
            Control preview = form.pctPreview;
            Mouse(preview, "OnMouseDown", preview.Width / 2 - 60, preview.Height / 2 - 30);
            Mouse(preview, "OnMouseMove", preview.Width / 2, preview.Height / 2);
            Mouse(preview, "OnMouseMove", preview.Width / 2 + 60, preview.Height / 2 + 30);
            Mouse(preview, "OnMouseUp", preview.Width / 2 + 60, preview.Height / 2 + 30);
            Application.DoEvents();
            return (T)form.m_Objects.GetFirstSelectedObject();
        }

        private static void Mouse(Control c, string method, int x, int y)
        {
            typeof(Control).GetMethod(method, Any).Invoke(c, new object[] { new MouseEventArgs(MouseButtons.Left, 1, x, y, 0) });
        }

        // A manager's control or field, also one its base class declares.
        private static T Get<T>(object owner, string name)
        {
            for (Type t = owner.GetType(); t != null; t = t.BaseType)
            {
                PropertyInfo p = t.GetProperty(name, Any | BindingFlags.DeclaredOnly);
                if (p != null)
                    return (T)p.GetValue(owner);
                FieldInfo f = t.GetField(name, Any | BindingFlags.DeclaredOnly);
                if (f != null)
                    return (T)f.GetValue(owner);
            }
            throw new MissingMemberException(owner.GetType().Name, name);
        }

        // A click on a ribbon item (a toggle button flips).
        private static void Click(RibbonItem item)
        {
            typeof(RibbonItem).GetMethod("OnItemClick", Any).Invoke(item, null);
        }

        // A pick from a ribbon colour grid.
        private static void Pick(RibbonColorPickerItem picker, Color c)
        {
            typeof(RibbonColorPickerItem).GetMethod("Pick", Any).Invoke(picker, new object[] { c });
        }

        // A choice from a ribbon combo's list.
        private static void Choose(RibbonComboBox combo, string text)
        {
            var box = Get<ComboBox>(combo, "combo");
            box.SelectedIndex = box.FindStringExact(text);
            typeof(ComboBox).GetMethod("OnSelectionChangeCommitted", Any).Invoke(box, new object[] { EventArgs.Empty });
        }

        private static void Undo(frmmain form)
        {
            Click(form.cmdUndoBig);
            Application.DoEvents();
        }

        // Saves the document as the program does and opens the file again; returns the named object.
        private static T SaveAndReopen<T>(frmmain form, string name) where T : GraphicsObject
        {
            string file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".gtxml");
            typeof(frmmain).GetMethod("SaveDocument", Any, null, new[] { typeof(string), typeof(bool) }, null).Invoke(form, new object[] { file, false });
            GraphicsInstance opened = GTMain.Factory.OpenInstance(file);
            File.Delete(file);
            return (T)opened.Composition.FindObject(name);
        }

        private static ColorF Rgb(Color c, float a = 1f)
        {
            return new ColorF(c.R / 255f, c.G / 255f, c.B / 255f, a);
        }

        [Fact]
        public void FillColour_PaletteAlphaTransparent_UndoneSavedAndRecentKept()
        {
            string recent = My.MySettings.Default.RecentColors;
            try
            {
                Editor.Run(form =>
                {
                    var rect = Draw<RectangleObject>(form, form.toolRectangle);
                    var fill = Editor.Field<UIBrushManager>(form, "m_FillBrush");
                    Pick(Get<RibbonColorPickerItem>(fill, "m_ColorPicker"), Color.Red);
                    Assert.Equal(GraphicsBrushType.Color, rect.Fill.Type);
                    Assert.Equal(Rgb(Color.Red), rect.Fill.Color);

                    var alpha = Get<UITrackTextBar>(fill, "m_ColorPickerAlpha");
                    Mouse(alpha.tbValue, "OnMouseDown", 5, 5);
                    alpha.tbValue.Value = 40;
                    Assert.Equal(Rgb(Color.Red, 0.4f), rect.Fill.Color);
                    Undo(form);
                    Assert.Equal(Rgb(Color.Red), rect.Fill.Color);

                    Click(Get<RibbonButton>(fill, "m_Transparent"));
                    Assert.Equal(GraphicsBrushType.None, rect.Fill.Type);
                    Assert.Equal(GraphicsBrushType.None, SaveAndReopen<RectangleObject>(form, rect.Name).Fill.Type);
                    Undo(form);
                    Assert.Equal(GraphicsBrushType.Color, rect.Fill.Type);
                });
                // The next run reads the recent colours from the saved settings.
                My.MySettings.Default.Reload();
                Assert.StartsWith(Color.Red.ToArgb().ToString("X8"), My.MySettings.Default.RecentColors);
            }
            finally
            {
                My.MySettings.Default.RecentColors = recent;
                My.MySettings.Default.Save();
            }
        }
    }
}
