/*
 * Exercises the editor's document jobs (new, resize, open, save, save as, saving to title folders,
 * the close prompt and PNG export) plus view controls, language switching and the copy-data
 * message, all through frmmain's own controls, keys and window messages. Modal dialogs are
 * answered by Answering: a UI-thread timer hands each new modal form the next queued answer and
 * closes and records any form beyond them. Each test instance owns a random temporary folder and a
 * copy of the settings file taken at construction. Dispose writes the settings back and empties
 * the folder. Some tests start a second editor process and poll files it writes.
 */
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
        /// <summary>
        /// xUnit builds a new instance for each test, so each test gets its own folder.
        /// </summary>
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        /// <summary>
        /// Null records that no settings file existed; Dispose then deletes any file the test
        /// created.
        /// </summary>
        private readonly byte[] m_Settings = File.Exists(Editor.SettingsFile) ? File.ReadAllBytes(Editor.SettingsFile) : null;

        public DocumentJobTests()
        {
            Directory.CreateDirectory(m_Dir);
        }

        public void Dispose()
        {
            // The settings file is shared with other runs: it gets back what it held.
            if (m_Settings != null)
                File.WriteAllBytes(Editor.SettingsFile, m_Settings);
            else if (File.Exists(Editor.SettingsFile))
                File.Delete(Editor.SettingsFile);
            // The folder stays: Mono's file dialog opens the last folder it showed, and one deleted hangs it.
            foreach (string file in Directory.GetFiles(m_Dir))
                File.Delete(file);
        }

        // Runs body while a timer answers the dialogs it opens, one answer per dialog, in order; a
        // dialog beyond them (an error message) is closed and fails the test.
        private static void Answering(Action body, params Action<Form>[] answers)
        {
            // Answers are used in the order the dialogs appear.
            var queue = new Queue<Action<Form>>(answers);
            // seen keeps a dialog that is still open on the next tick from being answered again.
            var seen = new HashSet<Form>();
            var unexpected = new List<string>();
            // A Windows Forms timer ticks on the UI thread, so it keeps firing inside a modal
            // dialog's message loop while body is blocked there.
            using (var timer = new System.Windows.Forms.Timer { Interval = 50 })
            {
                timer.Tick += (s, e) =>
                {
                    // Only forms that are modal, visible and not yet seen count; the main window
                    // is not modal.
                    Form dialog = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal && f.Visible && !seen.Contains(f));
                    if (dialog == null)
                        return;
                    seen.Add(dialog);
                    if (queue.Count > 0)
                        queue.Dequeue()(dialog);
                    else
                    {
                        // The dialog's control texts are joined so the failure shows what the
                        // unexpected dialog said.
                        unexpected.Add(string.Join(" ", dialog.Controls.Cast<Control>().Select(c => c.Text)));
                        dialog.Close();
                    }
                };
                timer.Start();
                body();
            }
            // Checked after the timer is gone: an extra dialog fails the test, and so does an
            // answer left unused.
            Assert.Empty(unexpected);
            Assert.Empty(queue);
        }

        private static Action<Form> Press(string button)
        {
            // Ampersands are stripped so a mnemonic caption such as "&Yes" matches "Yes"; First
            // throws if no button matches.
            return f => f.Controls.OfType<Button>().First(b => b.Text.Replace("&", "") == button).PerformClick();
        }

        // The file dialogs and the name prompt: the text goes into the box that has the focus.
        private static Action<Form> TypeAndPress(string text, string button)
        {
            return f =>
            {
                (f.ActiveControl ?? f.Controls.OfType<TextBox>().First()).Text = text;
                Press(button)(f);
            };
        }

        private static Action<Form> ChooseFormat(GraphicsFormat format)
        {
            return f =>
            {
                ((frmNewDocument)f).cboFormat.SelectedItem = Lang.GetText(format.ToString());
                Press(Lang.GetText("OK"))(f);
            };
        }

        private static void Key(frmmain form, Keys keys)
        {
            // ProcessDialogKey is protected and is called by reflection, so the form's shortcut
            // handling runs as it would for a key press.
            typeof(frmmain).GetMethod("ProcessDialogKey", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { keys });
        }

        private static GraphicsInstance Instance(frmmain form)
        {
            return Editor.Field<GraphicsInstance>(form, "m_Instance");
        }

        private static LayerObject Layer(frmmain form)
        {
            // The objects are added to and read from the first layer of the root composition.
            return Instance(form).Composition.Objects.OfType<LayerObject>().First();
        }

        private static void AddBox(frmmain form, string name)
        {
            // Begin and Commit wrap the add in one undo step, so the document counts as changed,
            // as it would after an edit.
            GraphicsEditorUndo undo = Instance(form).Composition.Undo;
            undo.Begin("Add");
            Layer(form).Composition.Add(new RectangleObject(Layer(form).Composition) { Name = name }, false);
            undo.Commit(true);
        }

        private static void AssertShows(frmmain form, string file, GraphicsFormat format)
        {
            Assert.Equal("Title Editor - " + file, form.Text);
            Assert.Equal(Lang.GetText(format.ToString()), form.lblFormat.Text);
        }

        // A 1280x720 title with one box "Box", as .gtxml and .gtzip.
        private string[] MakeDocuments()
        {
            // The XML is a 1280x720 root composition with one layer, whose nested composition
            // holds a 100x50 rectangle named Box at (10,20).
            string xml = Path.Combine(m_Dir, "Made.gtxml"), zip = Path.Combine(m_Dir, "Made.gtzip");
            File.WriteAllText(xml, "<Composition Width=\"1280\" Height=\"720\"><Layer Name=\"Layer1\" Dimensions=\"1280,720,0\"><Layer.Composition>" +
                "<Composition Width=\"1280\" Height=\"720\"><Rectangle Name=\"Box\" Dimensions=\"100,50,0\" Location=\"10,20,0\" /></Composition>" +
                "</Layer.Composition></Layer></Composition>");
            // The .gtxml is loaded through DummyFactory's device and written back out as a zip.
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
                // Ctrl+N opens the new-document dialog, answered with portrait 1280, whose
                // document size is 720x1280.
                Answering(() => Key(form, Keys.Control | Keys.N), ChooseFormat(GraphicsFormat.PORTRAIT_HD1280));
                Assert.Equal(new GraphicsSize(720, 1280), Instance(form).Document.Size);
                AssertShows(form, Lang.GetText("Untitled"), GraphicsFormat.PORTRAIT_HD1280);

                AddBox(form, "Box");
                // Resize first asks a question, answered No, and then shows the format dialog; the
                // box is still there afterwards.
                Answering(() => Editor.Click(form.cmdResize), Press("No"), ChooseFormat(GraphicsFormat.LANDSCAPE_HD720));
                Assert.Equal(new GraphicsSize(1280, 720), Instance(form).Document.Size);
                Assert.Equal(new[] { "Box" }, Editor.Names(Instance(form).Composition));
                AssertShows(form, Lang.GetText("Untitled"), GraphicsFormat.LANDSCAPE_HD720);
            });
        }
        [Fact]
        public void Open_ThroughDialogArgumentAndRecentList()
        {
            string[] made = MakeDocuments();
            Editor.Run(form =>
            {
                Answering(() => Key(form, Keys.Control | Keys.O), TypeAndPress(made[0], "Open"));
                Assert.Equal(new[] { "Box" }, Editor.Names(Instance(form).Composition));
                AssertShows(form, "Made.gtxml", GraphicsFormat.LANDSCAPE_HD720);
                Answering(() => Editor.Click(form.cmdOpen), TypeAndPress(made[1], "Open"));
                AssertShows(form, "Made.gtzip", GraphicsFormat.LANDSCAPE_HD720);

                // Newest first, kept in the settings; the menu's entry opens its file.
                Assert.Equal(Enumerable.Reverse(made), new Settings().GetRecent().Take(2));
                Assert.Equal(made[1], form.rAppMenu.RightPaneItems[0].Tag);
                // The second recent entry is the .gtxml, and it opens without any dialog.
                Answering(() => Editor.Click(form.rAppMenu.RightPaneItems[1]));
                AssertShows(form, "Made.gtxml", GraphicsFormat.LANDSCAPE_HD720);
                Assert.Equal(new[] { "Box" }, Editor.Names(Instance(form).Composition));
            });

            // The program's argument: a started editor opens it and lists it as recent in its own settings.
            string config = Path.Combine(m_Dir, "config"), settings = Path.Combine(config, "TitleEditor", "settings.txt");
            var start = new ProcessStartInfo("mono", "\"" + typeof(frmmain).Assembly.Location + "\" \"" + made[1] + "\"") { UseShellExecute = false };
            start.EnvironmentVariables["XDG_CONFIG_HOME"] = config;
            using (Process editor = Process.Start(start))
            {
                try
                {
                    // Polls up to 300 times at 100 ms, about 30 seconds, for the child to record
                    // the zip as recent.
                    for (int i = 0; i < 300 && !(File.Exists(settings) && File.ReadAllText(settings).Contains(made[1])); i++)
                        Thread.Sleep(100);
                    Assert.Contains("Recent=" + made[1], File.ReadAllLines(settings));
                }
                finally
                {
                    // The child is killed and awaited whether the assertion passed or not.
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
                Answering(() => Key(form, Keys.Control | Keys.S), TypeAndPress(xml, "Save"));
                AssertShows(form, "saved.gtxml", GraphicsFormat.LANDSCAPE_HD1080);
                // Saving leaves no undo checkpoints, so the document counts as unchanged.
                Assert.Equal(0, Instance(form).Composition.Undo.CheckpointCount);

                AddBox(form, "Second");
                Key(form, Keys.Control | Keys.S); // to the same file, no dialog
                Answering(() => Editor.Click(form.cmdSaveAs), TypeAndPress(zip, "Save"));
                AssertShows(form, "saved.gtzip", GraphicsFormat.LANDSCAPE_HD1080);
            });
            using (var factory = new DummyFactory())
                foreach (string file in new[] { xml, zip })
                    using (var c = new GraphicsComposition(factory.Device, factory.OpenDocument(file)))
                        Assert.Equal(new[] { "Box", "Second" }, c.Objects.OfType<LayerObject>().First().Composition.Objects.Select(o => o.Name));
            // The zip's thumbnail is a third of the 1920x1080 frame: 640x360.
            using (var png = new System.Drawing.Bitmap(new MemoryStream(GraphicsDocumentZip.GetThumbnail(zip))))
                Assert.Equal(new System.Drawing.Size(640, 360), png.Size);
        }

        [Fact]
        public void SaveToTitleFolders_AsksNameThenOverwrite()
        {
            // The title folders sit under the common application data folder. The test requires
            // the tree to be absent beforehand and deletes all of it afterwards.
            string titles = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "EvlaRo");
            string saved = Path.Combine(titles, "dCast", "Titles", "My", "Named.gtzip");
            Assert.False(Directory.Exists(titles));
            // Only this one Titles folder is created; the next check shows that no other product
            // folder is made.
            Directory.CreateDirectory(Path.Combine(titles, "dCast", "Titles"));
            try
            {
                Editor.Run(form =>
                {
                    AddBox(form, "Box");
                    // The button asks for a name, and the file goes into a My subfolder of the
                    // existing Titles folder.
                    Answering(() => Editor.Click(form.cmdSavedCast), TypeAndPress("Named", "OK"));
                    Assert.True(File.Exists(saved));
                    Assert.False(Directory.Exists(Path.Combine(titles, "xMix"))); // only folders that exist
                    // After saving to the title folder, the window still shows the document as
                    // Untitled.
                    AssertShows(form, Lang.GetText("Untitled"), GraphicsFormat.LANDSCAPE_HD1080);

                    // An empty file at the target makes the next save ask whether to overwrite.
                    File.WriteAllText(saved, "");
                    Answering(() => Editor.Click(form.cmdSavedCast), TypeAndPress("Named", "OK"), Press("No"));
                    // No leaves the empty file untouched.
                    Assert.Equal(0, new FileInfo(saved).Length);
                    Answering(() => Editor.Click(form.cmdSavedCast), TypeAndPress("Named", "OK"), Press("Yes"));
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
                // Save As gives the document a file, so the later Yes saves to kept.gtxml without
                // a file dialog.
                Answering(() => Editor.Click(form.cmdSaveAs), TypeAndPress(file, "Save"));
                AddBox(form, "Box");

                // Closing the window: Cancel keeps it open with the change.
                Answering(() => form.Close(), Press("Cancel"));
                // Cancel keeps the window open along with the unsaved box.
                Assert.True(form.Visible);
                // Replacing it by a new document: Yes saves it first, then the new document comes.
                Answering(() => Editor.Click(form.cmdNew), Press("Yes"), ChooseFormat(GraphicsFormat.LANDSCAPE_HD720));
                Assert.Equal(new GraphicsSize(1280, 720), Instance(form).Document.Size);
                Assert.Contains("Box", File.ReadAllText(file));
                // An unchanged document is replaced without a question.
                Answering(() => Editor.Click(form.cmdNew), ChooseFormat(GraphicsFormat.LANDSCAPE_HD1080));
            });
        }

        [Fact]
        public void ExportPNG_WritesAPictureOfTheDocumentsSize()
        {
            string png = Path.Combine(m_Dir, "frame.png");
            Editor.Run(form =>
            {
                Answering(() => Key(form, Keys.Control | Keys.N), ChooseFormat(GraphicsFormat.PORTRAIT_HD1280));
                // A portrait 1280 document must export a 720x1280 picture.
                Answering(() => Editor.Click(form.cmdExportPNG), TypeAndPress(png, "Save"));
            });
            using (var image = new System.Drawing.Bitmap(png))
                Assert.Equal(new System.Drawing.Size(720, 1280), image.Size);
        }
        // A wheel turn over the preview, as the window gets it (delta 120 is one notch).
        private static void Wheel(frmmain form, int delta)
        {
            // The wheel message carries its delta in the high word of wParam; 120 is one notch.
            var message = Message.Create(form.pctPreview.Handle, 0x20A, new IntPtr(delta << 16), IntPtr.Zero);
            // Control.WndProc is protected; calling it by reflection delivers the message straight
            // to the preview's handler.
            typeof(Control).GetMethod("WndProc", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form.pctPreview, new object[] { message });
        }

        // Holds Ctrl down as Mono's X11 driver records it: Control.ModifierKeys reads its key state table.
        private static void HoldCtrl(bool down)
        {
            // The X11 driver's keyboard object and its key table are private; a byte of 0x80 at
            // ControlKey reads as held.
            object keyboard = typeof(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            var keys = (byte[])keyboard.GetType().GetField("key_state_table", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(keyboard);
            keys[(int)Keys.ControlKey] = (byte)(down ? 0x80 : 0);
        }

        [Fact]
        public void View_ZoomPanFitSafeAreasAndStatusBar()
        {
            Editor.Run(form =>
            {
                GraphicsInstance instance = Instance(form);
                var zoom = (TrackBar)((ToolStripControlHost)Editor.Shown(form.tbZoom)).Control;
                Assert.Same(form.cStatusBar, zoom.Parent.Parent);
                // The trackbar is the zoom in percent: 200 gives Z = 2.
                zoom.Value = 200;
                Assert.Equal(2f, instance.PanZoom.Z);
                Assert.True(form.ContentVScroll.Visible);
                // Ctrl is released in finally so that later code never sees it held.
                HoldCtrl(true);
                try { Wheel(form, 120); }
                finally { HoldCtrl(false); }
                // One notch up with Ctrl raises the zoom from 200 to 212, Z = 2.12.
                Assert.Equal(212, form.tbZoom.Value);
                Assert.Equal(2.12f, instance.PanZoom.Z, 3);

                // The wheel alone pans down, the scroll bars pan either way (1000 is half the frame).
                Wheel(form, -1200);
                // -1200 is ten notches down; the expected pan is 120 × 540 / 1000 = 64.8.
                Assert.Equal(120 * 540 / 1000f, instance.PanZoom.Y, 3);
                form.ContentHScroll.Value = 500;
                // A scroll value of 500 is a quarter of the 1920 frame width: X = 480.
                Assert.Equal(480f, instance.PanZoom.X, 3);

                // Fit to window: whole frame, in the format's proportions, also in a narrow window.
                Answering(() => Editor.Click(form.cmdFitWindow));
                // Fit resets the pan to 0,0 and the zoom to 1, and the scroll bars are hidden.
                Assert.Equal(new GraphicsVector(0, 0, 1), instance.PanZoom);
                Assert.False(form.ContentHScroll.Visible);
                int width = form.Width;
                // At a width of 700 the preview must keep the 1920:1080 proportion, 1.8 to one
                // decimal.
                form.Width = 700;
                Assert.Equal(1920 / 1080f, form.pctPreview.Width / (float)form.pctPreview.Height, 1);
                form.Width = width;

                Assert.True(instance.SafeAreasVisible); // shown from the start
                Answering(() => Editor.Click(form.cmdSafeAreas));
                Assert.False(instance.SafeAreasVisible);
                Answering(() => Editor.Click(form.cmdSafeAreas));
                Assert.True(instance.SafeAreasVisible);

                // The status bar: format, frame rate, position of the mouse in the frame.
                Assert.Equal(Lang.GetText("LANDSCAPE_HD1080"), form.lblFormat.Text);
                // The label is cleared first, so the match proves the tick wrote it.
                form.lblFPS.Text = "";
                Editor.Raise(form.timTick, "OnTick", EventArgs.Empty);
                Assert.Matches(@"^\d+ FPS$", form.lblFPS.Text);
                Editor.Raise(form.pctPreview, "OnMouseMove", new MouseEventArgs(MouseButtons.None, 0, form.pctPreview.Width / 2, form.pctPreview.Height / 2, 0));
                // The preview's centre should map to about 960,540; values are rounded to tens to
                // absorb pixel rounding.
                Assert.Equal(new[] { 960f, 540f }, form.lblPosition.Text.Split(',').Select(v => (float)Math.Round(float.Parse(v) / 10) * 10));
            });
        }

        [Fact]
        public void Language_IsSavedAndTheProgramStartsAgainInIt()
        {
            // The started program's runtime writes the assemblies it loads to this log.
            string log = Path.Combine(m_Dir, "started.log");
            // The language switch ends this window's thread, so the form is created and shown on a
            // thread of its own.
            StartTests.RunOnUiThread(() =>
            {
                frmmain form = Program.Start();
                form.Show();
                Application.DoEvents();
                RibbonItem english = form.mnuLanguage.Items.Cast<RibbonItem>().Single();
                Assert.Equal("English", english.Text);
                // Mono logs assembly loads to the file, which shows that a restarted program ran.
                // The variables are set only around the click so the started process inherits
                // them.
                var env = new Dictionary<string, string> { { "MONO_LOG_LEVEL", "info" }, { "MONO_LOG_MASK", "asm" }, { "MONO_LOG_DEST", log } };
                foreach (var v in env)
                    Environment.SetEnvironmentVariable(v.Key, v.Value);
                try { Editor.Click(english); }
                finally
                {
                    foreach (var v in env)
                        Environment.SetEnvironmentVariable(v.Key, null);
                }
                // Clicking the language closes and disposes this window.
                Assert.True(form.IsDisposed); // this window's thread ended
                GTMain.Shutdown();
            });
            // The choice is saved as "en" in the shared settings.
            Assert.Equal("en", new Settings().GetString("Language", ""));
            // Polls up to 100 times at 100 ms for the log to name the editor's executable.
            for (int i = 0; i < 100 && !(File.Exists(log) && File.ReadAllText(log).Contains(Application.ExecutablePath)); i++)
                Thread.Sleep(100);
            Assert.Contains("'" + Application.ExecutablePath + "'", File.ReadAllText(log));
            // Started again, the editor is in the saved language: its menu marks it.
            Editor.Run(form => Assert.NotNull(form.mnuLanguage.Items[0].LargeImage));
        }

        [Fact]
        public void CopyData_OpensTheHandedOverPath()
        {
            string file = MakeDocuments()[1];
            Editor.Run(form =>
            {
                // The path goes into unmanaged memory as UTF-16, so cbData is two bytes per
                // character.
                IntPtr text = Marshal.StringToHGlobalUni(file);
                var data = new COPYDATASTRUCT { cbData = file.Length * 2, lpData = text };
                // The structure is copied to unmanaged memory too, and its pointer is the lParam
                // of the copy-data message, 0x4A.
                IntPtr lParam = Marshal.AllocHGlobal(Marshal.SizeOf(data));
                try
                {
                    Marshal.StructureToPtr(data, lParam, false);
                    var message = Message.Create(form.Handle, 0x4A, IntPtr.Zero, lParam);
                    // Answering with no answers: any dialog the handler opens, such as an error,
                    // fails the test.
                    Answering(() => typeof(Form).GetMethod("WndProc", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { message }));
                }
                finally
                {
                    // Both blocks are freed only after the handler has returned and read them.
                    Marshal.FreeHGlobal(lParam);
                    Marshal.FreeHGlobal(text);
                }
                AssertShows(form, "Made.gtzip", GraphicsFormat.LANDSCAPE_HD720);
                Assert.Equal(new[] { "Box" }, Editor.Names(Instance(form).Composition));
            });
        }
    }
}
