using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using C1.Win.C1Ribbon;
using GraphicsEngine;
using Xunit;

namespace TitleEditor.Tests
{
    /// <summary>
    /// Drives the editor as the program joins it: starts it as Main does, shows the main form,
    /// runs a test body on the form's thread and closes the form afterwards.
    /// </summary>
    internal static class Editor
    {
        internal static readonly string SettingsFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TitleEditor", "settings.txt");

        static Editor()
        {
            // Mono's file dialog opens the last folder an earlier run showed, and hangs when that folder is gone.
            File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".mono", "mwf_config"));
        }

        internal static void Run(Action<frmmain> body)
        {
            StartTests.RunOnUiThread(() =>
            {
                frmmain form = Program.Start();
                form.Show();
                Application.DoEvents();
                try
                {
                    body(form);
                }
                finally
                {
                    // A changed document would ask to be saved: the test's document is thrown away.
                    Field<GraphicsEngine.GraphicsInstance>(form, "m_Instance").Composition.Undo.Checkpoint();
                    form.Close();
                }
            });
        }

        // A control or field of an object, also one its base class declares.
        internal static T Field<T>(object owner, string name)
        {
            const BindingFlags any = BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance | BindingFlags.DeclaredOnly;
            for (Type t = owner.GetType(); t != null; t = t.BaseType)
            {
                PropertyInfo p = t.GetProperty(name, any);
                if (p != null)
                    return (T)p.GetValue(owner);
                FieldInfo f = t.GetField(name, any);
                if (f != null)
                    return (T)f.GetValue(owner);
            }
            throw new MissingMemberException(owner.GetType().Name, name);
        }

        /// <summary>
        /// Opens, through the editor's own open path, a saved 1920x1080 document whose layer holds a
        /// rectangle "Box", an ellipse "Dot", a ticker "Ticker" and an image "Picture"; more adds to it.
        /// </summary>
        internal static GraphicsComposition Open(frmmain form, Action<GraphicsComposition> more = null)
        {
            string file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".gtxml");
            using (var factory = new DummyFactory())
            {
                var c = new GraphicsComposition(factory.Device, new GraphicsSize(1920, 1080));
                GraphicsCompositionLayer layer = c.AddLayer().Composition;
                Add(layer, new RectangleObject(layer), "Box", 100, 100);
                Add(layer, new EllipseObject(layer), "Dot", 500, 300);
                Add(layer, new TickerObject(layer), "Ticker", 0, 900);
                Add(layer, new ImageObject(layer), "Picture", 1200, 200);
                if (more != null)
                    more(c);
                c.ToDocument().Save(file);
            }
            string settings = File.Exists(SettingsFile) ? File.ReadAllText(SettingsFile) : null;
            try
            {
                Invoke(form, "OpenDocument", file);
            }
            finally
            {
                // Opening adds the file to the shared recent list: put the list back.
                if (settings == null)
                    File.Delete(SettingsFile);
                else
                    File.WriteAllText(SettingsFile, settings);
                File.Delete(file);
            }
            return Field<GraphicsInstance>(form, "m_Instance").Composition;
        }

        private static void Add(GraphicsCompositionLayer layer, GraphicsObject o, string name, float x, float y)
        {
            o.Name = name;
            o.Location = new GraphicsVector(x, y, 0);
            o.Dimensions = new GraphicsVector(200, 100, 0);
            layer.Add(o, false);
        }

        // The names of the first layer's objects, back to front.
        internal static string[] Names(GraphicsComposition c)
        {
            return ((LayerObject)c.Objects[0]).Composition.Objects.OrderBy(o => o.ZIndex).Select(o => o.Name).ToArray();
        }

        /// <summary>
        /// Selects the named objects of the first layer, as a click in the layer list does.
        /// </summary>
        internal static void Select(frmmain form, params string[] names)
        {
            GraphicsComposition c = Field<GraphicsInstance>(form, "m_Instance").Composition;
            var layer = (LayerObject)c.Objects[0];
            c.Editor.UnselectAll(null);
            layer.Composition.Editor.UnselectAll(null);
            c.Editor.SelectObject(layer);
            foreach (string name in names)
                layer.Composition.Editor.SelectObject(c.FindObject(name));
            form.m_Objects.UpdateSelectedObjects();
            Application.DoEvents();
        }

        /// <summary>
        /// Saves the document as the editor does and gives what opening the file again yields.
        /// </summary>
        internal static void Reopen(frmmain form, Action<GraphicsComposition> check)
        {
            string file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".gtzip");
            try
            {
                Invoke(form, "SaveDocument", file, false);
                using (var factory = new DummyFactory())
                using (var c = new GraphicsComposition(factory.Device, factory.OpenDocument(file)))
                    check(c);
            }
            finally
            {
                File.Delete(file);
            }
        }

        // Raises a control's (or timer's) event as its protected On... method does.
        internal static void Raise(object c, string method, EventArgs e)
        {
            c.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance, null, new[] { e.GetType() }, null).Invoke(c, new object[] { e });
        }

        internal static void Invoke(object owner, string method, params object[] args)
        {
            owner.GetType().GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance, null, args.Select(a => a.GetType()).ToArray(), null).Invoke(owner, args);
        }

        internal static T Control<T>(frmmain form, string name)
        {
            return (T)typeof(frmmain).GetProperty(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).GetValue(form);
        }

        /// <summary>
        /// The Windows Forms item that shows a ribbon item.
        /// </summary>
        internal static ToolStripItem Shown(RibbonItem item)
        {
            return Field<ToolStripItem>(item, "Item");
        }

        internal static RibbonTab ShowTab(frmmain form, string name)
        {
            var tab = Control<RibbonTab>(form, name);
            typeof(C1Ribbon).GetMethod("Select", BindingFlags.NonPublic | BindingFlags.Instance, null, new[] { typeof(RibbonTab) }, null).Invoke(Field<C1Ribbon>(tab, "Ribbon"), new object[] { tab });
            Application.DoEvents();
            return tab;
        }

        // A choice from a ribbon combo's list, as a person makes it: the index changes, then the choice is committed.
        internal static void Pick(RibbonComboBox combo, string text)
        {
            int i = 0;
            while (combo.Items[i].Text != text)
                i++;
            combo.SelectedIndex = i;
            Raise(Field<ComboBox>(combo, "combo"), "OnSelectionChangeCommitted", EventArgs.Empty);
            Application.DoEvents();
        }

        /// <summary>
        /// Opens a ribbon menu (and first the menu it sits in), which fills it, and clicks its item with the given text.
        /// </summary>
        internal static void ClickMenuItem(RibbonDropDownBase menu, string text, RibbonDropDownBase parent = null)
        {
            if (parent != null)
                ((ToolStripDropDownItem)Shown(parent)).ShowDropDown();
            ((ToolStripDropDownItem)Shown(menu)).ShowDropDown();
            Application.DoEvents();
            Click(menu.Items.Cast<RibbonItem>().First(i => i.Text == text));
            ((ToolStripDropDownItem)Shown(parent ?? menu)).HideDropDown();
        }

        /// <summary>
        /// Clicks the Windows Forms item that shows a ribbon item (the main part of a split button).
        /// </summary>
        internal static void Click(RibbonItem item)
        {
            var shown = Shown(item);
            if (shown is ToolStripSplitButton)
                ((ToolStripSplitButton)shown).PerformButtonClick();
            else if (shown != null)
                shown.PerformClick();
            else // an item of a menu not opened yet
                Invoke(item, "OnItemClick");
            Application.DoEvents();
        }

        /// <summary>
        /// Clicks a gallery item where it is shown: in the ribbon or in the gallery's opened drop-down.
        /// </summary>
        internal static void ClickGalleryItem(RibbonGallery gallery, string text)
        {
            int i = 0;
            while (gallery.Items[i].Text != text)
                i++;
            var dropDown = Shown(gallery) as ToolStripDropDownItem;
            if (dropDown != null)
                dropDown.ShowDropDown();
            Application.DoEvents();
            var view = Field<Control>(gallery, dropDown != null ? "full" : "inline");
            Assert.NotNull(view.Parent);
            var cell = (System.Drawing.Rectangle)view.GetType().GetMethod("Cell", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(view, new object[] { i });
            Raise(view, "OnMouseClick", new MouseEventArgs(MouseButtons.Left, 1, cell.X + cell.Width / 2, cell.Y + cell.Height / 2, 0));
            Application.DoEvents();
        }

        /// <summary>
        /// Types a number into a Format tab box as a person does: the box takes the focus first.
        /// </summary>
        internal static void Type(frmmain form, string box, string text)
        {
            var input = Field<TextBox>(Control<RibbonControlHost>(form, box).Control, "txtValue");
            input.Focus();
            Application.DoEvents();
            input.Text = text;
            form.ActiveControl = null;
            Application.DoEvents();
        }

        // Runs act on the first shown form of type F (a modal dialog) from a timer on the UI thread.
        internal static void WhenShown<F>(Func<F, bool> match, Action<F> act) where F : Form
        {
            var timer = new Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().ToArray())
                    if (f is F dialog && f.Visible && match(dialog))
                    {
                        timer.Dispose();
                        act(dialog);
                        return;
                    }
            };
            timer.Start();
        }

        internal static T Find<T>(Control root, Func<T, bool> match) where T : Control
        {
            foreach (Control c in root.Controls)
            {
                if (c is T t && match(t))
                    return t;
                T inner = Find(c, match);
                if (inner != null)
                    return inner;
            }
            return null;
        }
    }
}
