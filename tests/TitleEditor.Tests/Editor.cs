using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using C1.Win.C1Ribbon;
using GraphicsEngine;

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

        internal static T Field<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance).GetValue(owner);
        }

        /// <summary>
        /// Opens, through the editor's own open path, a saved 1920x1080 document that build fills.
        /// </summary>
        internal static GraphicsComposition Open(frmmain form, Action<GraphicsComposition> build)
        {
            string file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".gtxml");
            using (var factory = new DummyFactory())
            {
                var c = new GraphicsComposition(factory.Device, new GraphicsSize(1920, 1080));
                build(c);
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

        internal static void Pick(RibbonComboBox combo, string text)
        {
            int i = 0;
            while (combo.Items[i].Text != text)
                i++;
            combo.SelectedIndex = i;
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
            else
                shown.PerformClick();
            Application.DoEvents();
        }
    }
}
