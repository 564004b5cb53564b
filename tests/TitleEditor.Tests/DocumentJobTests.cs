using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using C1.Win.C1Ribbon;
using GraphicsEngine;
using Xunit;

namespace TitleEditor.Tests
{
    /// <summary>
    /// The editor's document, view and settings jobs, driven through frmmain's controls and handlers.
    /// Modal dialogs are answered from a timer on the form's thread, as a person would answer them.
    /// </summary>
    public class DocumentJobTests : IDisposable
    {
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        private static readonly string SettingsFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TitleEditor", "settings.txt");
        private readonly byte[] m_Settings = File.Exists(SettingsFile) ? File.ReadAllBytes(SettingsFile) : null;

        public DocumentJobTests()
        {
            Directory.CreateDirectory(m_Dir);
        }

        public void Dispose()
        {
            // The settings file is shared with other runs: it gets back what it held.
            if (m_Settings != null)
                File.WriteAllBytes(SettingsFile, m_Settings);
            else if (File.Exists(SettingsFile))
                File.Delete(SettingsFile);
            Directory.Delete(m_Dir, true);
        }

        // Runs body while a timer answers the dialogs it opens, one answer per dialog, in order.
        private static void Answering(Action body, params Action<Form>[] answers)
        {
            var queue = new Queue<Action<Form>>(answers);
            var seen = new HashSet<Form>();
            using (var timer = new System.Windows.Forms.Timer { Interval = 50 })
            {
                timer.Tick += (s, e) =>
                {
                    Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal && f.Visible && !seen.Contains(f));
                    if (dialog == null || queue.Count == 0)
                        return;
                    seen.Add(dialog);
                    queue.Dequeue()(dialog);
                };
                timer.Start();
                body();
            }
            Assert.Empty(queue);
        }

        private static Action<Form> Press(string button)
        {
            return f => f.Controls.OfType<Button>().First(b => b.Text.Replace("&", "") == button).PerformClick();
        }

        // The file dialogs and the name prompt: the text goes into the box that has the focus.
        private static Action<Form> Type(string text, string button)
        {
            return f =>
            {
                (f.ActiveControl ?? f.Controls.OfType<TextBox>().First()).Text = text;
                Press(button)(f);
            };
        }

        private static Action<Form> Choose(GraphicsFormat format)
        {
            return f =>
            {
                ((frmNewDocument)f).cboFormat.SelectedItem = Lang.GetText(format.ToString());
                Press(Lang.GetText("OK"))(f);
            };
        }

        private static void Click(RibbonItem item)
        {
            ((ToolStripItem)typeof(RibbonItem).GetField("Item", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(item)).PerformClick();
        }

        private static void Key(frmmain form, Keys keys)
        {
            typeof(frmmain).GetMethod("ProcessDialogKey", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { keys });
        }

        private static GraphicsInstance Instance(frmmain form)
        {
            return Editor.Field<GraphicsInstance>(form, "m_Instance");
        }

        private static LayerObject Layer(frmmain form)
        {
            return Instance(form).Composition.Objects.OfType<LayerObject>().First();
        }

        private static void AddBox(frmmain form, string name)
        {
            GraphicsEditorUndo undo = Instance(form).Composition.Undo;
            undo.Begin("Add");
            Layer(form).Composition.Add(new RectangleObject(Layer(form).Composition) { Name = name }, false);
            undo.Commit(true);
        }

        private static string[] Names(frmmain form)
        {
            return Layer(form).Composition.Objects.Select(o => o.Name).ToArray();
        }

        private static void AssertShows(frmmain form, string file, GraphicsFormat format)
        {
            Assert.Equal("Title Editor - " + file, form.Text);
            Assert.Equal(Lang.GetText(format.ToString()), form.lblFormat.Text);
        }

        // A 1280x720 title with one box "Box", as .gtxml and .gtzip.
        private string[] MakeDocuments()
        {
            string xml = Path.Combine(m_Dir, "Made.gtxml"), zip = Path.Combine(m_Dir, "Made.gtzip");
            File.WriteAllText(xml, "<Composition Width=\"1280\" Height=\"720\"><Layer Name=\"Layer1\" Dimensions=\"1280,720,0\"><Layer.Composition>" +
                "<Composition Width=\"1280\" Height=\"720\"><Rectangle Name=\"Box\" Dimensions=\"100,50,0\" Location=\"10,20,0\" /></Composition>" +
                "</Layer.Composition></Layer></Composition>");
            using (var factory = new DummyFactory())
            using (var c = new GraphicsComposition(factory.Device, factory.OpenDocument(xml)))
                c.ToZip(true).Save(zip);
            return new[] { xml, zip };
        }

        [Fact]
        public void New_HasTheChosenFormatsSize_AndResizeKeepsTheObjects()
        {
            Editor.Run(form =>
            {
                Answering(() => Key(form, Keys.Control | Keys.N), Choose(GraphicsFormat.PORTRAIT_HD1280));
                Assert.Equal(new GraphicsSize(720, 1280), Instance(form).Document.Size);
                AssertShows(form, Lang.GetText("Untitled"), GraphicsFormat.PORTRAIT_HD1280);

                AddBox(form, "Box");
                Answering(() => Click(form.cmdResize), Press("No"), Choose(GraphicsFormat.LANDSCAPE_HD720));
                Assert.Equal(new GraphicsSize(1280, 720), Instance(form).Document.Size);
                Assert.Equal(new[] { "Box" }, Names(form));
                AssertShows(form, Lang.GetText("Untitled"), GraphicsFormat.LANDSCAPE_HD720);
            });
        }
    }
}
