using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace TitleEditor.Tests
{
    /// <summary>
    /// Drives the editor as the program joins it: starts it as Main does, shows the main form,
    /// runs a test body on the form's thread and closes the form afterwards.
    /// </summary>
    internal static class Editor
    {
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
    }
}
