/*
 * Starts the title editor through Program.Start on a dedicated STA thread. Reflection reads
 * frmmain's private fields to check for a new 1920×1080 document and a set value in each manager
 * field. Closing the form should then clear GTMain.Factory and dispose the checked controls.
 * RunOnUiThread is internal, so other test classes in the assembly can reach it.
 */
using System;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using GraphicsEngine;
using TitleEditor;
using Xunit;

namespace TitleEditor.Tests
{
    public class StartTests
    {
        /// <summary>
        /// Runs a body on its own STA thread with window-message exceptions thrown rather than
        /// shown in a dialog; fails when the body throws or does not finish within two minutes.
        /// </summary>
        internal static void RunOnUiThread(Action body)
        {
            // The worker thread writes error, and it is read only after Join, which makes that
            // write visible here.
            Exception error = null;
            var thread = new Thread(() =>
            {
                try
                {
                    Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException);
                    body();
                }
                catch (Exception ex)
                {
                    error = ex;
                }
            });
            // The apartment state must be set before Start; Windows Forms expects its UI thread to
            // run in a single-threaded apartment.
            thread.SetApartmentState(ApartmentState.STA);
            // If the body hangs past the timeout, a background thread does not keep the test
            // process alive.
            thread.IsBackground = true;
            thread.Start();
            // Join returns false after two minutes, and the assertion then fails without waiting
            // for the thread to end.
            Assert.True(thread.Join(TimeSpan.FromMinutes(2)), "the UI thread did not finish");
            if (error != null)
                throw new Exception("UI thread failed", error);
        }

        private static object Field(frmmain form, string name)
        {
            // GetField returns null for an unknown name, so a renamed field makes GetValue throw
            // and the test fails.
            return typeof(frmmain).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        [Fact]
        public void Start_OpensMainFormWithNewFullHdDocumentAndManagers()
        {
            RunOnUiThread(() =>
            {
                frmmain form = Program.Start();
                Assert.NotNull(GTMain.Factory);
                form.Show();
                // Pumps the messages queued by Show, so the handlers that run on them have
                // finished before the fields are read.
                Application.DoEvents();

                var instance = (GraphicsInstance)Field(form, "m_Instance");
                Assert.NotNull(instance);
                Assert.Equal(1920, instance.Document.Width);
                Assert.Equal(1080, instance.Document.Height);
                Assert.NotNull(form.m_Objects);
                // The loop covers nine manager fields, and a field that is still null fails the
                // test.
                foreach (string manager in new[] { "m_Text", "m_Arrange", "m_FillBrush", "m_StrokeBrush", "m_Format", "m_Transitions", "m_Effects", "m_Styles", "m_Data" })
                    Assert.NotNull(Field(form, manager));

                form.Close();
                // Closing the form must also tear down the factory that Program.Start created.
                Assert.Null(GTMain.Factory);
                // Controls left undisposed are finalized after Mono's X11 driver has shut down, and fail there.
                Assert.True(form.cboRFontName.Control.IsDisposed);
                Assert.True(form.ctxRightClick.IsDisposed);
            });
        }
    }
}
