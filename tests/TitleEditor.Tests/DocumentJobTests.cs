using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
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

        // Runs body while a timer answers the dialogs it opens, one answer per dialog, in order; a
        // dialog beyond them (an error message) is closed and fails the test.
        private static void Answering(Action body, params Action<Form>[] answers)
        {
            var queue = new Queue<Action<Form>>(answers);
            var seen = new HashSet<Form>();
            var unexpected = new List<string>();
            using (var timer = new System.Windows.Forms.Timer { Interval = 50 })
            {
                timer.Tick += (s, e) =>
                {
                    Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal && f.Visible && !seen.Contains(f));
                    if (dialog == null)
                        return;
                    seen.Add(dialog);
                    if (queue.Count > 0)
                        queue.Dequeue()(dialog);
                    else
                    {
                        unexpected.Add(string.Join(" ", dialog.Controls.Cast<Control>().Select(c => c.Text)));
                        dialog.Close();
                    }
                };
                timer.Start();
                body();
            }
            Assert.Empty(unexpected);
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
        [Fact]
        public void Open_ThroughDialogArgumentAndRecentList()
        {
            string[] made = MakeDocuments();
            Editor.Run(form =>
            {
                Answering(() => Key(form, Keys.Control | Keys.O), Type(made[0], "Open"));
                Assert.Equal(new[] { "Box" }, Names(form));
                AssertShows(form, "Made.gtxml", GraphicsFormat.LANDSCAPE_HD720);
                Answering(() => Click(form.cmdOpen), Type(made[1], "Open"));
                AssertShows(form, "Made.gtzip", GraphicsFormat.LANDSCAPE_HD720);

                // Newest first, kept in the settings; the menu's entry opens its file.
                Assert.Equal(Enumerable.Reverse(made), new Settings().GetRecent().Take(2));
                Assert.Equal(made[1], form.rAppMenu.RightPaneItems[0].Tag);
                Answering(() => Click(form.rAppMenu.RightPaneItems[1]));
                AssertShows(form, "Made.gtxml", GraphicsFormat.LANDSCAPE_HD720);
                Assert.Equal(new[] { "Box" }, Names(form));
            });

            // The program's argument: a started editor opens it and lists it as recent in its own settings.
            string config = Path.Combine(m_Dir, "config"), settings = Path.Combine(config, "TitleEditor", "settings.txt");
            var start = new ProcessStartInfo("mono", "\"" + typeof(frmmain).Assembly.Location + "\" \"" + made[1] + "\"") { UseShellExecute = false };
            start.EnvironmentVariables["XDG_CONFIG_HOME"] = config;
            using (Process editor = Process.Start(start))
            {
                try
                {
                    for (int i = 0; i < 300 && !(File.Exists(settings) && File.ReadAllText(settings).Contains(made[1])); i++)
                        Thread.Sleep(100);
                    Assert.Contains("Recent=" + made[1], File.ReadAllLines(settings));
                }
                finally
                {
                    editor.Kill();
                    editor.WaitForExit();
                }
            }
        }

        [Fact]
        public void SaveAndSaveAs_WriteGtxmlAndGtzipWithThumbnail()
        {
            string xml = Path.Combine(m_Dir, "saved.gtxml"), zip = Path.Combine(m_Dir, "saved.gtzip");
            Editor.Run(form =>
            {
                AddBox(form, "Box");
                Answering(() => Key(form, Keys.Control | Keys.S), Type(xml, "Save"));
                AssertShows(form, "saved.gtxml", GraphicsFormat.LANDSCAPE_HD1080);
                Assert.Equal(0, Instance(form).Composition.Undo.CheckpointCount);

                AddBox(form, "Second");
                Key(form, Keys.Control | Keys.S); // to the same file, no dialog
                Answering(() => Click(form.cmdSaveAs), Type(zip, "Save"));
                AssertShows(form, "saved.gtzip", GraphicsFormat.LANDSCAPE_HD1080);
            });
            using (var factory = new DummyFactory())
                foreach (string file in new[] { xml, zip })
                    using (var c = new GraphicsComposition(factory.Device, factory.OpenDocument(file)))
                        Assert.Equal(new[] { "Box", "Second" }, c.Objects.OfType<LayerObject>().First().Composition.Objects.Select(o => o.Name));
            using (var png = new System.Drawing.Bitmap(new MemoryStream(GraphicsDocumentZip.GetThumbnail(zip))))
                Assert.Equal(new System.Drawing.Size(640, 360), png.Size);
        }

        [Fact]
        public void SaveToTitleFolders_AsksNameThenOverwrite()
        {
            string titles = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "EvlaRo");
            string saved = Path.Combine(titles, "dCast", "Titles", "My", "Named.gtzip");
            Assert.False(Directory.Exists(titles));
            Directory.CreateDirectory(Path.Combine(titles, "dCast", "Titles"));
            try
            {
                Editor.Run(form =>
                {
                    AddBox(form, "Box");
                    Answering(() => Click(form.cmdSavedCast), Type("Named", "OK"));
                    Assert.True(File.Exists(saved));
                    Assert.False(Directory.Exists(Path.Combine(titles, "xMix"))); // only folders that exist
                    AssertShows(form, Lang.GetText("Untitled"), GraphicsFormat.LANDSCAPE_HD1080);

                    File.WriteAllText(saved, "");
                    Answering(() => Click(form.cmdSavedCast), Type("Named", "OK"), Press("No"));
                    Assert.Equal(0, new FileInfo(saved).Length);
                    Answering(() => Click(form.cmdSavedCast), Type("Named", "OK"), Press("Yes"));
                    Assert.NotEqual(0, new FileInfo(saved).Length);
                });
            }
            finally
            {
                Directory.Delete(titles, true);
            }
        }

        [Fact]
        public void SavePrompt_GuardsAChangedDocument()
        {
            string file = Path.Combine(m_Dir, "kept.gtxml");
            Editor.Run(form =>
            {
                Answering(() => Click(form.cmdSaveAs), Type(file, "Save"));
                AddBox(form, "Box");

                // Closing the window: Cancel keeps it open with the change.
                Answering(() => form.Close(), Press("Cancel"));
                Assert.True(form.Visible);
                // Replacing it by a new document: Yes saves it first, then the new document comes.
                Answering(() => Click(form.cmdNew), Press("Yes"), Choose(GraphicsFormat.LANDSCAPE_HD720));
                Assert.Equal(new GraphicsSize(1280, 720), Instance(form).Document.Size);
                Assert.Contains("Box", File.ReadAllText(file));
                // An unchanged document is replaced without a question.
                Answering(() => Click(form.cmdNew), Choose(GraphicsFormat.LANDSCAPE_HD1080));
            });
        }

        [Fact]
        public void ExportPNG_WritesAPictureOfTheDocumentsSize()
        {
            string png = Path.Combine(m_Dir, "frame.png");
            Editor.Run(form =>
            {
                Answering(() => Key(form, Keys.Control | Keys.N), Choose(GraphicsFormat.PORTRAIT_HD1280));
                Answering(() => Click(form.cmdExportPNG), Type(png, "Save"));
            });
            using (var image = new System.Drawing.Bitmap(png))
                Assert.Equal(new System.Drawing.Size(720, 1280), image.Size);
        }
    }
}
